Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' Wraps one inspector and the task pane that the add-in adds to it. When the inspector closes, the
''' pane and the wrapper's entry in EurekaAddIn.InspectorWrappers go with it.
''' </summary>
Public Class InspectorWrapper
    Private WithEvents _Inspector As Outlook.Inspector
    Private _TaskPane As Microsoft.Office.Tools.CustomTaskPane

    Public Sub New(inspector As Outlook.Inspector)
        _Inspector = inspector
        _TaskPane = Globals.EurekaAddIn.CustomTaskPanes.Add(New TaskPaneControl(), "Eurêka", inspector)
        _TaskPane.Visible = True
    End Sub

    Private Sub Inspector_Close() Handles _Inspector.Close
        Globals.EurekaAddIn.CustomTaskPanes.Remove(_TaskPane)
        Globals.EurekaAddIn.InspectorWrappers.Remove(_Inspector)
        _TaskPane = Nothing
        _Inspector = Nothing
    End Sub

End Class
