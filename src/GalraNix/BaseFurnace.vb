Namespace GalraNix
''' <summary>
''' A furnace: its pieces by ID, and the piece selected in it. Setting SelectedPieceID raises
''' SelectedPieceChanged, which the controls showing this furnace follow.
''' </summary>
Public MustInherit Class BaseFurnace
    Public Event SelectedPieceChanged(ByVal PieceID As String)

    Public Property Contents() As Dictionary(Of String, BasePiece)

    Private m_SelectedPieceID As String
    Public Property SelectedPieceID() As String
        Get
            Return m_SelectedPieceID
        End Get
        Set(ByVal value As String)
            m_SelectedPieceID = value
            RaiseEvent SelectedPieceChanged(value)
        End Set
    End Property

    ' Fill the data members from the job data
    Protected MustOverride Sub ParseJobData(ByVal data() As Byte, _
                ByVal offset As Integer)
End Class
End Namespace
