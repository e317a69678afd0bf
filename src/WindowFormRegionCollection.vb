' Wraps a list of Outlook form regions and adds typed lookups for four region classes. Each lookup
' walks the collection in order and returns the first region of its class, or Nothing when none is
' present, so callers must check for Nothing.
Imports Microsoft.Office.Tools.Outlook

<System.Diagnostics.DebuggerNonUserCode()>
Friend NotInheritable Class WindowFormRegionCollection
    Inherits FormRegionCollectionBase

    ''' <summary>
    ''' The given list goes unchanged to the base collection, which every lookup below enumerates.
    ''' </summary>
    Public Sub New(ByVal list As System.Collections.Generic.IList(Of Microsoft.Office.Tools.Outlook.IFormRegion))
        MyBase.New(list)

    End Sub

    Friend ReadOnly Property TacheForm() As TacheForm
        Get
            ' Only the first match is returned, so any later region of the same class is never
            ' reached.
            For Each FormRegion As Object In Me
                If TypeOf FormRegion Is TacheForm Then
                    Return DirectCast(FormRegion, TacheForm)
                End If
            Next

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Despite its name, this property finds ReportForm regions.
    ''' </summary>
    Friend ReadOnly Property CompteRenduForm() As ReportForm
        Get
            For Each FormRegion As Object In Me
                If TypeOf FormRegion Is ReportForm Then
                    Return DirectCast(FormRegion, ReportForm)
                End If
            Next

            Return Nothing
        End Get
    End Property
    Friend ReadOnly Property ContactSelection() As ContactErpForm
        Get
            For Each FormRegion As Object In Me
                If TypeOf FormRegion Is ContactErpForm Then
                    Return DirectCast(FormRegion, ContactErpForm)
                End If
            Next

            Return Nothing
        End Get
    End Property

    Friend ReadOnly Property ActionForm() As ActionForm
        Get
            For Each FormRegion As Object In Me
                If TypeOf FormRegion Is ActionForm Then
                    Return DirectCast(FormRegion, ActionForm)
                End If
            Next
            Return Nothing
        End Get
    End Property

End Class
