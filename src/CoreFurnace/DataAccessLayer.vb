' Keeps a single shared object that acts both as the holder of the selected piece name and as the
' source of that piece's 3x3 temperature grid. Setting SelectedPiece stores the name and raises
' EDataChanged, so listeners can re-read GetIsothermTemperatures. FactoryProvider hands out that
' same instance under either interface.
Namespace CoreFurnace
Public Class DataAccessLayer
    Implements InteropIsothermControl.IGetIsothermTemperatures
    Implements InteropSelectionControl.ISelectedPiece

    Private Shared m_Singleton As DataAccessLayer = Nothing
    Private Sub New()

    End Sub
    Public Shared ReadOnly Property DefInstance()
        Get
            ' Created on first access; every later access returns the same object.
            If m_Singleton Is Nothing Then m_Singleton = New DataAccessLayer
            Return m_Singleton
        End Get
    End Property
    Public Function GetIsothermTemperatures() As Double(,) Implements InteropIsothermControl.IGetIsothermTemperatures.GetIsothermTemperatures
        ' The grids are built anew on each call, so a caller that edits the returned array does
        ' not affect later results.
        Dim Piece1Temps(,) As Double = New Double(2, 2) {{159, 240, 136}, {240, 1150, 229}, {133, 239, 160}}
        Dim Piece2Temps(,) As Double = New Double(2, 2) {{240, 1150, 240}, {1150, 1501, 1150}, {240, 1150, 240}}
        Dim Piece3Temps(,) As Double = New Double(2, 2) {{1150, 501, 1150}, {1501, 1501, 1501}, {1150, 1501, 1150}}
        Dim Piece4Temps(,) As Double = New Double(2, 2) {{1501, 1501, 1501}, {1501, 1501, 1501}, {1501, 1501, 1501}}
        Dim Piece5Temps(,) As Double = New Double(2, 2) {{1501, 1501, 1501}, {1501, 1750, 1501}, {1501, 1501, 1501}}

        ' Any unmatched name, including Nothing before a selection is made, falls to the Piece5
        ' grid.
        Select Case SelectedPiece
            Case "Piece1"
                Return Piece1Temps
            Case "Piece2"
                Return Piece2Temps
            Case "Piece3"
                Return Piece3Temps
            Case "Piece4"
                Return Piece4Temps
            Case Else
                Return Piece5Temps
        End Select

    End Function
    Private m_SelectedPiece As String
    Property SelectedPiece() As String Implements InteropSelectionControl.ISelectedPiece.SelectedPiece
        Get
            Return m_SelectedPiece
        End Get
        Set(ByVal Value As String)
            m_SelectedPiece = Value
            ' Raised on every assignment, even when the value is unchanged.
            RaiseEvent EDataChanged()
        End Set
    End Property

    Public Event EDataChanged() Implements InteropIsothermControl.IGetIsothermTemperatures.EDataChanged

End Class

Friend Module FactoryProvider
    Public Function GetIsothermDataProvider() As InteropIsothermControl.IGetIsothermTemperatures
        Return DataAccessLayer.DefInstance
    End Function
    Public Function GetSelectedProvider() As InteropSelectionControl.ISelectedPiece
        Return DataAccessLayer.DefInstance
    End Function

End Module
End Namespace
