' Helpers that find or create the add-in's Outlook folders, read items from them, look up single
' items and read or write custom item properties. The folder getters search the subfolders of the
' default Contacts or Calendar folder by name and create a missing one, so the Get and Find
' methods can change the store as a side effect. Action, task and contact lookups run Restrict
' filters on folders fetched through those getters, while the id lookup scans its array argument.
' Reading a text property creates it when missing, whereas reading a date returns
' DateTime.MinValue.
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Office.Core

Public Class OutlookUtils

    Public Shared Function GetContactFolder(name As String) As MAPIFolder
        Dim rootFolder As MAPIFolder = Globals.EurekaAddIn.Application.GetNamespace("MAPI").GetDefaultFolder(OlDefaultFolders.olFolderContacts)
        Dim targetFolder As MAPIFolder = Nothing
        ' The loop does not stop at the first match, so if several subfolders share the name, the
        ' last one enumerated wins. The comparison is case-sensitive, and a missing folder is
        ' created, so this lookup can modify the store.
        For Each folder As MAPIFolder In rootFolder.Folders
            If folder.Name.Equals(name) Then
                targetFolder = folder
            End If
        Next
        If targetFolder Is Nothing Then
            targetFolder = rootFolder.Folders.Add(name, OlDefaultFolders.olFolderContacts)
        End If
        Return targetFolder
    End Function

    Public Shared Function GetSavedMailFolder(rootFolder As Folder, name As String) As MAPIFolder
        Dim targetFolder As MAPIFolder = Nothing
        For Each folder As MAPIFolder In rootFolder.Folders
            If folder.Name.Equals(name) Then
                targetFolder = folder
            End If
        Next
        If targetFolder Is Nothing Then
            ' The new folder is created with the mail (Inbox) item type.
            targetFolder = rootFolder.Folders.Add(name, OlDefaultFolders.olFolderInbox)
        End If
        Return targetFolder
    End Function

    Public Shared Function GetAppointementFolder(Optional name As String = "") As MAPIFolder
        Dim rootFolder As MAPIFolder = Globals.EurekaAddIn.Application.GetNamespace("MAPI").GetDefaultFolder(OlDefaultFolders.olFolderCalendar)
        ' An empty name returns the default calendar itself and skips the field setup below.
        If name = String.Empty Then
            Return rootFolder
        End If
        Dim targetFolder As MAPIFolder = Nothing
        For Each folder As MAPIFolder In rootFolder.Folders
            If folder.Name.Equals(name) Then
                targetFolder = folder
            End If
        Next
        If targetFolder Is Nothing Then
            targetFolder = rootFolder.Folders.Add(name, OlDefaultFolders.olFolderCalendar)
        End If
        ' Both fields are registered on the folder because the Restrict filters in FindAppointment
        ' name them. The Find check keeps repeated calls from adding them twice.
        If targetFolder.UserDefinedProperties.Find("Eureka.NACC") Is Nothing Then
            targetFolder.UserDefinedProperties.Add("Eureka.NACC", OlUserPropertyType.olText, True, 1)
        End If
        If targetFolder.UserDefinedProperties.Find("Eureka.TacheNumeroOrdre") Is Nothing Then
            targetFolder.UserDefinedProperties.Add("Eureka.TacheNumeroOrdre", OlUserPropertyType.olText, True, 1)
        End If
        Return targetFolder
    End Function

    Public Shared Function GetContactItems() As ContactItem()
        Dim folder As MAPIFolder = GetContactFolder(OlFolders.ContactFolder)
        Dim items = (From p As ContactItem In folder.Items).ToArray()
        Return items
    End Function

    Public Shared Function GetAppointementItems() As AppointmentItem()
        Dim folder As MAPIFolder = GetAppointementFolder(OlFolders.AppointmentFolder)
        Dim items = (From p As AppointmentItem In folder.Items).ToArray()
        Return items
    End Function

    Public Shared Function GetTachesAppointementItems() As AppointmentItem()
        Dim folders() As MAPIFolder = {GetAppointementFolder(OlFolders.TachesFolder), GetAppointementFolder(OlFolders.TachesTeletravailFolder)}
        Dim items As AppointmentItem() = {}
        For Each folder As MAPIFolder In folders
            ' Items keep folder order: all of TachesFolder first, then TachesTeletravailFolder.
            ' Each pass rebuilds the array.
            items = items.Concat((From p As AppointmentItem In folder.Items).ToArray()).ToArray()
        Next
        Return items
    End Function

    Public Shared Sub ClearTachesAppointementItems()
        Dim folders() As MAPIFolder = {GetAppointementFolder(OlFolders.TachesFolder), GetAppointementFolder(OlFolders.TachesTeletravailFolder)}
        For Each folder As MAPIFolder In folders
            ' Indices start at 1, and removing an item shifts the later ones down, so deleting
            ' from the end keeps every remaining index valid. With three items, removing index 1
            ' first would turn item 2 into item 1, and an upward loop would skip it.
            For index = folder.Items.Count To 1 Step -1
                folder.Items.Remove(index)
            Next
        Next
    End Sub

    Public Shared Function FindAppointment(action As Action, items As AppointmentItem()) As AppointmentItem
        Dim folder As MAPIFolder = GetAppointementFolder(OlFolders.AppointmentFolder)
        ' Trailing spaces are trimmed and single quotes are doubled so the number fits inside the
        ' quoted filter literal. A NumAction of A'1 followed by spaces becomes [Eureka.NACC] =
        ' 'A''1'. Only the first match is returned, or Nothing.
        Dim filter As String = "[Eureka.NACC] = '" & action.NumAction.TrimEnd().Replace("'", "''") & "'"
        Dim appointment As AppointmentItem = (From p As AppointmentItem In folder.Items.Restrict(filter)).FirstOrDefault()
        Return appointment
    End Function

    Public Shared Function FindAppointment(tache As Tache, items As AppointmentItem()) As AppointmentItem
        Dim folders() As MAPIFolder = {GetAppointementFolder(OlFolders.TachesFolder), GetAppointementFolder(OlFolders.TachesTeletravailFolder)}
        Dim appointment As AppointmentItem = Nothing
        ' The ordinary task folder is searched before the telework one, and the first hit ends the
        ' search.
        For Each folder As MAPIFolder In folders
            Dim filter As String = "[Eureka.TacheNumeroOrdre] = '" & tache.NumeroOrdre.TrimEnd().Replace("'", "''") & "'"
            appointment = (From p As AppointmentItem In folder.Items.Restrict(filter)).FirstOrDefault()
            If appointment IsNot Nothing Then
                Exit For
            End If
        Next
        Return appointment
    End Function

    Public Shared Function FindAppointment(id As String, items As AppointmentItem()) As AppointmentItem
        Dim appointment As AppointmentItem = Nothing
        ' Only items whose Categories begins with the add-in's appointment category are compared.
        ' Because there is no early exit, the last matching item in the array is returned.
        For Each _appointment As AppointmentItem In items
            If _appointment.Categories IsNot Nothing AndAlso _appointment.Categories.StartsWith(OlCategory.AppointmentCategory) Then
                If _appointment.ConversationID = id Then
                    appointment = _appointment
                End If
            End If
        Next
        Return appointment
    End Function

    Public Shared Function FindContact(client As Client, items As ContactItem()) As ContactItem
        Dim folder As MAPIFolder = GetContactFolder(OlFolders.ContactFolder)
        ' FullName is wrapped in double quotes here, so embedded double quotes are doubled: Ab"C
        ' becomes [FullName] = "Ab""C".
        Dim filter As String = "[FullName] = """ & client.RSSC.Replace("""", """""") & """"
        Dim contact As ContactItem = (From p As ContactItem In folder.Items.Restrict(filter)).FirstOrDefault()
        Return contact
    End Function

    Public Shared Function GetUserProperty(item As ContactItem, propertyName As String) As String
        Dim result As UserProperty = item.UserProperties(propertyName)
        If result Is Nothing Then
            ' A missing property is added as a text field that is also registered on the folder.
            ' The item is not saved here.
            result = item.UserProperties.Add(propertyName, OlUserPropertyType.olText, True, 1)
        End If
        Return result.Value
    End Function

    Public Shared Function GetUserProperty(item As AppointmentItem, propertyName As String) As String
        Dim result As UserProperty = item.UserProperties(propertyName)
        If result Is Nothing Then
            result = item.UserProperties.Add(propertyName, OlUserPropertyType.olText, True, 1)
        End If
        Return result.Value
    End Function

    Public Shared Function GetDateTimeUserProperty(item As AppointmentItem, propertyName As String) As DateTime
        Dim result As UserProperty = item.UserProperties.Find(propertyName)
        ' Uses Find and never creates the property, so an unset date reads as DateTime.MinValue.
        Return If(result Is Nothing, DateTime.MinValue, result.Value)
    End Function

    Public Shared Function GetDateTimeUserProperty(item As ContactItem, propertyName As String) As DateTime
        Dim result As UserProperty = item.UserProperties.Find(propertyName)
        Return If(result Is Nothing, DateTime.MinValue, result.Value)
    End Function

    Public Shared Sub SetUserProperty(item As ContactItem, propertyName As String, value As String)
        If GetUserProperty(item, propertyName) Is Nothing Then
            item.UserProperties.Add(propertyName, OlUserPropertyType.olText, True, 1)
        End If
        ' The value is set only on the in-memory item; callers such as OlCompteRendu.Update must
        ' save it.
        item.UserProperties(propertyName).Value = value
    End Sub

    Public Shared Sub SetUserProperty(item As AppointmentItem, propertyName As String, value As String)
        If GetUserProperty(item, propertyName) Is Nothing Then
            item.UserProperties.Add(propertyName, OlUserPropertyType.olText, True, 1)
        End If
        item.UserProperties(propertyName).Value = value
    End Sub

    Public Shared Sub SetDateTimeUserProperty(item As AppointmentItem, propertyName As String, value As Date)
        If item.UserProperties.Find(propertyName) Is Nothing Then
            ' The property is created as a date-time field on first write, so the stored value
            ' keeps its type.
            item.UserProperties.Add(propertyName, OlUserPropertyType.olDateTime, True, 1)
        End If
        item.UserProperties(propertyName).Value = value
    End Sub

    Public Shared Sub SetContactDateTimeUserProperty(item As ContactItem, propertyName As String, value As Date)
        If item.UserProperties.Find(propertyName) Is Nothing Then
            item.UserProperties.Add(propertyName, OlUserPropertyType.olDateTime, True, 1)
        End If
        item.UserProperties(propertyName).Value = value
    End Sub

    Public Shared Function GetSelection(control As IRibbonControl) As Object
        Dim currentSelection As Selection = Nothing
        ' When the ribbon passes a Selection as the control's context, that Selection is used
        ' directly. Otherwise the active explorer's selection is returned.
        If TypeOf control.Context Is Selection Then
            currentSelection = DirectCast(control.Context, Selection)
        Else
            currentSelection = Globals.EurekaAddIn.Application.ActiveExplorer().Selection
        End If
        Return currentSelection
    End Function

End Class
