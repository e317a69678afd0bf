' Exposes the add-in's form regions through two default indexers. Each returns the regions shown
' in a given explorer or inspector window by asking the add-in's GetFormRegions for a
' WindowFormRegionCollection.
Imports Microsoft.Office.Tools.Outlook

<System.Diagnostics.DebuggerNonUserCode()> _
Friend NotInheritable Class ThisFormRegionCollection
    Inherits FormRegionCollectionBase

    Public Sub New(list As IList(Of Microsoft.Office.Tools.Outlook.IFormRegion))
        MyBase.New(list)
    End Sub

    Default Friend ReadOnly Property Item(explorer As Microsoft.Office.Interop.Outlook.Explorer) As WindowFormRegionCollection
        Get
            Return Globals.EurekaAddIn.GetFormRegions(explorer, GetType(WindowFormRegionCollection))
        End Get
    End Property

    Default Friend ReadOnly Property Item(inspector As Microsoft.Office.Interop.Outlook.Inspector) As WindowFormRegionCollection
        Get
            Return Globals.EurekaAddIn.GetFormRegions(inspector, GetType(WindowFormRegionCollection))
        End Get
    End Property

End Class
