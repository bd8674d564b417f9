' Keeps one process-wide instance that owns a shared sorted list of furnaces keyed by integer
' index. The private constructor fills that list with two job furnaces of five pieces each, and
' each piece holds a 3x3 grid of isotherm temperatures. Callers reach the instance through
' GetDataProvider, typed as IGetDataAccessLayer. Changing the selected furnace index raises
' SelectedFuranceChanged. A timer started in the constructor raises DataUpdated on a timer thread,
' so subscribers run off the caller's thread.
Imports System.Timers

Namespace GalraNix

    Public Class DataAccessLayer
        Implements IGetDataAccessLayer

        Public Event SelectedFuranceChanged(ByVal NewFurnaceIndex As Integer) Implements IGetDataAccessLayer.SelectedFuranceChanged
        Public Event DataUpdated(ByVal Trigger As Integer) Implements IGetDataAccessLayer.DataUpdated

        ''' <summary>
        ''' Shared and filled only by the constructor, with keys 0 and 1.
        ''' </summary>
        Private Shared m_Furnace As New SortedList(Of Integer, BaseFurnace)

        ' Timer used to periodically update state.
        Private UpdateTimer As New Timer(5000)

        ' The singleton instance.
        Private Shared m_Singleton As New DataAccessLayer

        ' The current furnace cooresponds to the observables.
        Private Shared m_SelectedFurnaceIndex As Integer

        ''' <summary>
        ''' Looks up by key, not position, so an index other than 0 or 1 throws
        ''' KeyNotFoundException.
        ''' </summary>
        Public ReadOnly Property GetFurnace(ByVal FurnaceIndex As Integer) As BaseFurnace Implements IGetDataAccessLayer.Item
            Get
                Return m_Furnace.Item(FurnaceIndex)
            End Get
        End Property


        Public Shared ReadOnly Property DefInstance() As DataAccessLayer
            Get
                Return m_Singleton
            End Get
        End Property

        Public Property SelectedFurnaceIndex() As Integer Implements IGetDataAccessLayer.SelectedFurnaceIndex
            Get
                Return m_SelectedFurnaceIndex
            End Get
            Set(ByVal value As Integer)
                ' Raises only on a real change: setting 1 while 0 is selected raises it with 1,
                ' and setting 1 again does nothing.
                If m_SelectedFurnaceIndex <> value Then
                    m_SelectedFurnaceIndex = value
                    If (Not Me.SelectedFuranceChangedEvent Is Nothing) Then RaiseEvent SelectedFuranceChanged(m_SelectedFurnaceIndex)
                End If
            End Set
        End Property


        ''' <summary>
        ''' The timer is started before the furnaces are built, but its first Elapsed comes 5 s
        ''' later.
        ''' </summary>
        Private Sub New()

            ' Register callback for timer.
            UpdateTimer.AutoReset = True
            AddHandler UpdateTimer.Elapsed, AddressOf OnUpdateTimerElapsed
            UpdateTimer.Enabled = True

            ' Build FurnaceCollection
#Region "Load Job Furnaces"
            Dim newJobfurnace As New JobFurnace
            m_Furnace.Add(0, newJobfurnace)

            Dim newJobContents As New Dictionary(Of String, BasePiece)
            newJobContents.Item("Piece1") = New JobPiece
            newJobContents.Item("Piece1").IsothermTemperatures = New Double(,) {{240, 159, 240}, {240, 240, 229}, {240, 240, 239}}
            newJobContents.Item("Piece2") = New JobPiece
            newJobContents.Item("Piece2").IsothermTemperatures = New Double(,) {{1150, 240, 1150}, {1501, 240, 1501}, {1150, 240, 1150}}
            newJobContents.Item("Piece3") = New JobPiece
            newJobContents.Item("Piece3").IsothermTemperatures = New Double(,) {{1150, 501, 1150}, {1501, 501, 1501}, {1150, 1501, 1150}}
            newJobContents.Item("Piece4") = New JobPiece
            newJobContents.Item("Piece4").IsothermTemperatures = New Double(,) {{1501, 1501, 1501}, {1501, 1501, 1501}, {1501, 1501, 1501}}
            newJobContents.Item("Piece5") = New JobPiece
            newJobContents.Item("Piece5").IsothermTemperatures = New Double(,) {{1501, 1750, 1750}, {1501, 1501, 1750}, {1750, 1750, 1750}}

            ' The piece is selected after Contents is assigned, so "Piece1" names a key that
            ' exists.
            m_Furnace.Item(0).Contents = newJobContents
            m_Furnace.Item(0).SelectedPieceID = "Piece1"

            newJobfurnace = New JobFurnace
            m_Furnace.Add(1, newJobfurnace)

            ' A new dictionary is needed because furnace 0 now holds the first one, and reusing it
            ' would make both furnaces share the same pieces.
            newJobContents = New Dictionary(Of String, BasePiece)
            newJobContents.Item("Piece1") = New JobPiece
            newJobContents.Item("Piece1").IsothermTemperatures = New Double(,) {{1501, 1501, 1501}, {1501, 1750, 1501}, {1501, 1501, 1501}}
            newJobContents.Item("Piece2") = New JobPiece
            newJobContents.Item("Piece2").IsothermTemperatures = New Double(,) {{1501, 1501, 1501}, {1501, 1501, 1501}, {1501, 1501, 1501}}
            newJobContents.Item("Piece3") = New JobPiece
            newJobContents.Item("Piece3").IsothermTemperatures = New Double(,) {{1150, 501, 1150}, {1501, 1501, 1501}, {1150, 1501, 1150}}
            newJobContents.Item("Piece4") = New JobPiece
            newJobContents.Item("Piece4").IsothermTemperatures = New Double(,) {{240, 1150, 240}, {1150, 1501, 1150}, {240, 1150, 240}}
            newJobContents.Item("Piece5") = New JobPiece
            newJobContents.Item("Piece5").IsothermTemperatures = New Double(,) {{159, 240, 136}, {240, 1150, 229}, {133, 239, 160}}

            m_Furnace.Item(1).Contents = newJobContents
            m_Furnace.Item(1).SelectedPieceID = "Piece4"

            ' This goes through the property, but the index is already 0, so no event fires.
            SelectedFurnaceIndex = 0
#End Region

        End Sub

        Public Sub OnUpdateTimerElapsed(ByVal source As Object, ByVal e As ElapsedEventArgs)
            Try
                ' The handler waits 10 s before raising, so each DataUpdated arrives at least 15 s
                ' after the previous timer start.
                Threading.Thread.Sleep(10000)
                ' A static local keeps its value across calls, so the trigger runs 0, 1, 0, 1,
                ' because (1 + 1) Mod 2 = 0.
                Static Ct As Integer
                Debug.WriteLine("Hello from UpdateTimer.")
                RaiseEvent DataUpdated(Ct)
                Ct = (Ct + 1) Mod 2

            Catch Exc As Exception
                Debug.Print(Exc.Message)
            End Try

        End Sub
    End Class

    ' Constructor class returns DataAccessLayer singleton instance.
    Public Module FactoryProvider

        ''' <summary>
        ''' Returns the same singleton on every call.
        ''' </summary>
        Public Function GetDataProvider() As IGetDataAccessLayer
            Return DataAccessLayer.DefInstance
        End Function

    End Module


End Namespace
