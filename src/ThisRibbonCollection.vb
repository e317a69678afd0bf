<System.Diagnostics.DebuggerNonUserCode()>
<System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "15.0.0.0")>
Partial Friend NotInheritable Class Globals

    ''' <summary>
    ''' Must be assigned before Ribbons is first read, because Ribbons calls GetRibbonFactory on it.
    ''' </summary>
    Private Shared _factory As Microsoft.Office.Tools.Outlook.Factory

    Private Shared _ThisRibbonCollection As ThisRibbonCollection

    Private Shared _EurekaAddIn As EurekaAddIn

    Private Shared _ThisFormRegionCollection As ThisFormRegionCollection

    Private Sub New()
    End Sub

    Friend Shared Property EurekaAddIn() As EurekaAddIn
        Get
            Return _EurekaAddIn
        End Get
        Set(value As EurekaAddIn)
            ' Write-once: the first assignment stores the value, and any later assignment throws
            ' NotSupportedException, even when the same value is passed again.
            If _EurekaAddIn Is Nothing Then
                _EurekaAddIn = value
            Else
                Throw New NotSupportedException
            End If
        End Set
    End Property

    Friend Shared Property Factory() As Microsoft.Office.Tools.Outlook.Factory
        Get
            Return _factory
        End Get
        Set(value As Microsoft.Office.Tools.Outlook.Factory)
            ' Same write-once rule as EurekaAddIn; a second assignment throws.
            If _factory Is Nothing Then
                _factory = value
            Else
                Throw New NotSupportedException
            End If
        End Set
    End Property

    Friend Shared ReadOnly Property Ribbons() As ThisRibbonCollection
        Get
            ' Built on first read from the factory's ribbon factory and cached; if Factory is
            ' still Nothing this line throws NullReferenceException.
            If _ThisRibbonCollection Is Nothing Then
                _ThisRibbonCollection = New ThisRibbonCollection(_factory.GetRibbonFactory())
            End If
            Return _ThisRibbonCollection
        End Get
    End Property

    Friend Shared ReadOnly Property FormRegions() As ThisFormRegionCollection
        Get
            ' Built on first read from EurekaAddIn.GetFormRegions and cached, so EurekaAddIn must
            ' already be assigned; later reads return the same collection.
            If _ThisFormRegionCollection Is Nothing Then
                _ThisFormRegionCollection = New ThisFormRegionCollection(EurekaAddIn.GetFormRegions())
            End If
            Return _ThisFormRegionCollection
        End Get
    End Property
End Class

<System.Diagnostics.DebuggerNonUserCode()>
<System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "15.0.0.0")>
Friend NotInheritable Class ThisRibbonCollection
    Inherits Microsoft.Office.Tools.Ribbon.RibbonCollectionBase

    Friend Sub New(ByVal factory As Microsoft.Office.Tools.Ribbon.RibbonFactory)
        MyBase.New(factory)
    End Sub

    ''' <summary>
    ''' Indexing by an Inspector returns the ribbon collection tied to that Outlook window, fetched
    ''' through the base class GetRibbonContextCollection.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal inspector As Microsoft.Office.Interop.Outlook.Inspector) As ThisRibbonCollection
        Get
            Return Me.GetRibbonContextCollection(Of ThisRibbonCollection)(inspector)
        End Get
    End Property

    ''' <summary>
    ''' The Explorer overload works the same way for explorer windows.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal explorer As Microsoft.Office.Interop.Outlook.Explorer) As ThisRibbonCollection
        Get
            Return Me.GetRibbonContextCollection(Of ThisRibbonCollection)(explorer)
        End Get
    End Property

End Class
