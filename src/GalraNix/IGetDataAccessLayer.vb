Namespace GalraNix
''' <summary>
''' The control rereads SelectedFurnaceIndex when SelectedFuranceChanged is raised, so update the
''' index before raising it.
''' </summary>
Public Interface IGetDataAccessLayer
    ' Fired when the selected furnace changes (the UI has made a change).
    Event SelectedFuranceChanged(ByVal FurnaceIndex As Integer)

    ' Notify subscriber that the data has been updated.
    Event DataUpdated(ByVal FurnaceIndex As Integer)

    ' Get/Set the Selected Furnace
    Property SelectedFurnaceIndex() As Integer

    ' Get the furnace at the given index
    Default ReadOnly Property Item(ByVal FurnaceIndex As Integer) As BaseFurnace
End Interface
End Namespace
