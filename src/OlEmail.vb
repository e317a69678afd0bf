' Wraps one Outlook mail item and turns it into the add-in's Email record plus a list of base64
' attachment payloads. ToEmail builds the record by calling the other getters for sender,
' recipients, identifier, attachment flag and importance. For sent mail it replaces the sender
' fields with the session user's Exchange identity. GetMailId is computed again for the record and
' for each payload, so all output from one item carries the same identifier. HasData and
' ToEmailData apply the same attachment filter, so the flag is true exactly when ToEmailData
' yields at least one attachment besides the saved message copy.
Imports Microsoft.Office.Interop
Imports System.Text.RegularExpressions
''' <summary>
''' Plain holder for one recipient; GetRecipientEmailAddresses sets Type to "To", "CC", "BC" or an
''' empty string.
''' </summary>
Public Class OlEmailRecipient
    Public Property Name As String
    Public Property Address As String
    Public Property Type As String
End Class

Public Class OlEmail
    ''' <summary>
    ''' Every member reads and writes through this one item reference, so a Nothing item only fails
    ''' once a member is called.
    ''' </summary>
    Public Sub New(emailItem As Outlook.MailItem)
        _EmailItem = emailItem
    End Sub

    ''' <summary>
    ''' Private, so code outside the class cannot create a wrapper without an item.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' MAPI property tags read through PropertyAccessor: attachment bytes, attachment method,
    ''' attachment flags and the raw transport headers.
    ''' </summary>
    Private Const PR_ATTACH_DATA_BIN As String = "http://schemas.microsoft.com/mapi/proptag/0x37010102"
    Private Const PR_ATTACH_METHOD As String = "http://schemas.microsoft.com/mapi/proptag/0x37050003"
    Private Const PR_ATTACH_FLAGS As String = "http://schemas.microsoft.com/mapi/proptag/0x37140003"
    Private Const PR_HEADERS As String = "http://schemas.microsoft.com/mapi/proptag/0x007D001E"

    Private _EmailItem As Outlook.MailItem = Nothing

    Public Sub MarkAsSaved()
        _EmailItem.UnRead = False
        _EmailItem.Save()
    End Sub

    ''' <summary>
    ''' The destination comes from the settings, and the item moves only when its current folder
    ''' path differs from the destination's path, so an item already there stays put.
    ''' </summary>
    Public Sub MoveInSavedEmailFolder(rootFolder As Outlook.Folder)
        Dim settings = SettingsManager.GetInstance()
        Dim saveFolder = OutlookUtils.GetSavedMailFolder(rootFolder, settings.EmailsMoveAfterSaveInEurekaFolder)
        If CType(_EmailItem.Parent, Outlook.MAPIFolder).FullFolderPath <> saveFolder.FullFolderPath Then
            _EmailItem.Move(saveFolder)
        End If
    End Sub

    Public Function GetMailId() As String
        Dim headers = _EmailItem.PropertyAccessor.GetProperty(PR_HEADERS)
        ' Matches the Message-ID header, allowing line breaks after the colon, and captures only
        ' letters, digits, '@' and '.' between angle brackets; any other id leaves the match empty
        ' and goes to the fallback.
        Dim messageId = Regex.Match(CStr(headers), "Message-ID:(\n|\r|\r\n)* <([A-Za-z0-9@.]+)>", RegexOptions.IgnoreCase)

        Dim rslt As String = String.Empty

        If Not String.IsNullOrEmpty(messageId.Value) Then
            ' The whole match still holds the header name, the brackets and any line breaks; the
            ' replacements remove the first two, and Trim removes the whitespace left around the
            ' id.
            rslt = messageId.Value.Replace("Message-ID:", String.Empty).Replace("<", String.Empty).Replace(">", String.Empty).Trim
        Else
            Dim domain As String = String.Empty
            Dim senderAdress = GetSenderEmailAddress()

            If senderAdress IsNot Nothing Then
                Dim senderAdresses = Regex.Split(senderAdress, "@")

                If senderAdresses.Count() > 1 Then
                    domain = senderAdresses(1)
                End If
            End If
            ' Fallback id built from the received time in lowercase hex ticks plus the text
            ' between the sender's first and second '@'. For example, 255 ticks and sender "a@b"
            ' give "ff@b". With no sender or no '@', the id ends in a bare '@'.
            rslt = Hex(_EmailItem.ReceivedTime.Ticks).ToLower & "@" & domain
        End If

        Return rslt
    End Function

    Public Function GetSenderEmailAddress() As String
        Dim sendAdress = _EmailItem.SenderEmailAddress

        ' Exchange senders carry an Exchange-form address, so the SMTP address is resolved from
        ' the Sender entry instead, and is empty if that fails.
        If _EmailItem.SenderEmailType = "EX" Then
            sendAdress = GetExchangeEmailAddress(_EmailItem.Sender)
        End If

        Return sendAdress
    End Function

    ''' <summary>
    ''' Reads the session's current user, not the mail item; returns Nothing when there is no
    ''' address entry or no Exchange user behind it.
    ''' </summary>
    Public Function GetAccountEmailAddress() As String
        Dim rslt As String = Nothing

        Dim address = Globals.EurekaAddIn.Application.Session.CurrentUser.AddressEntry
        If address IsNot Nothing Then
            Dim user As Outlook.ExchangeUser = address.GetExchangeUser()
            If user IsNot Nothing Then
                rslt = user.PrimarySmtpAddress
            End If
        End If

        Return rslt
    End Function

    ''' <summary>
    ''' Same lookup as GetAccountEmailAddress, but returns the Exchange user's display name.
    ''' </summary>
    Public Function GetAccountName() As String
        Dim rslt As String = Nothing

        Dim address = Globals.EurekaAddIn.Application.Session.CurrentUser.AddressEntry
        If address IsNot Nothing Then
            Dim user As Outlook.ExchangeUser = address.GetExchangeUser()
            If user IsNot Nothing Then
                rslt = user.Name
            End If
        End If

        Return rslt
    End Function

    ''' <summary>
    ''' Returns the primary SMTP address for Exchange users and Exchange distribution lists; a
    ''' Nothing entry, any other entry type, or a failed lookup gives an empty string.
    ''' </summary>
    Public Function GetExchangeEmailAddress(addressEntry As Outlook.AddressEntry) As String
        Dim rslt As String = String.Empty
        If addressEntry IsNot Nothing Then
            If addressEntry.AddressEntryUserType = Outlook.OlAddressEntryUserType.olExchangeUserAddressEntry Then
                Dim exchUser As Outlook.ExchangeUser = addressEntry.GetExchangeUser()
                If exchUser IsNot Nothing Then
                    rslt = exchUser.PrimarySmtpAddress
                End If

            ElseIf addressEntry.AddressEntryUserType = Outlook.OlAddressEntryUserType.olExchangeDistributionListAddressEntry Then
                Dim exchDL As Outlook.ExchangeDistributionList = addressEntry.GetExchangeDistributionList()
                If exchDL IsNot Nothing Then
                    rslt = exchDL.PrimarySmtpAddress
                End If
            End If

        End If
        Return rslt
    End Function

    Public Function GetRecipientEmailAddresses() As List(Of OlEmailRecipient)
        Dim rslt As List(Of OlEmailRecipient) = New List(Of OlEmailRecipient)

        Dim recipients = _EmailItem.Recipients
        For Each recipient As Outlook.Recipient In recipients
            ' Type 0 is skipped; 1, 2 and 3 map to the labels below, and any other value keeps an
            ' empty label.
            If recipient.Type <> 0 Then
                Dim recipientType As String = String.Empty
                Select Case recipient.Type
                    Case 1
                        recipientType = "To"
                    Case 2
                        recipientType = "CC"
                    Case 3
                        recipientType = "BC"
                End Select

                Dim addressEntry = recipient.AddressEntry

                Dim olRecipient = New OlEmailRecipient() With {.Address = addressEntry.Address, .Name = addressEntry.Name, .Type = recipientType}

                ' For Exchange entries the raw address is replaced by the resolved SMTP address,
                ' which may be empty.
                If addressEntry.Type = "EX" Then
                    olRecipient.Address = GetExchangeEmailAddress(addressEntry)
                End If

                rslt.Add(olRecipient)

            End If
        Next

        Return rslt
    End Function

    Public Function IsSentEmail() As Boolean
        ' Compares the default Sent Items folder with the folder open in the active explorer, not
        ' with the item's own folder.
        Dim sentItems = Globals.EurekaAddIn.Application.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderSentMail)
        Dim activeFolder = Globals.EurekaAddIn.Application.ActiveExplorer().CurrentFolder

        Return sentItems.FullFolderPath = activeFolder.FullFolderPath
    End Function

    Public Function GetImportance() As String
        Dim rslt = "Normal"
        ' Any importance other than low or high, normal included, gives "Normal".
        Select Case _EmailItem.Importance
            Case Outlook.OlImportance.olImportanceLow
                rslt = "Low"
            Case Outlook.OlImportance.olImportanceHigh
                rslt = "High"
            Case Else
                rslt = "Normal"
        End Select

        Return rslt
    End Function

    Public Function HasData() As Boolean

        Dim rslt As Boolean = False

        ' Stops at the first attachment that passes the flags-0 and method-1 filter, the same
        ' filter ToEmailData uses to choose payloads.
        For Each attachment As Outlook.Attachment In _EmailItem.Attachments
            Dim pr_ATTACH_TYPE As Object = attachment.PropertyAccessor.GetProperty(PR_ATTACH_METHOD)
            If attachment.PropertyAccessor.GetProperty(PR_ATTACH_FLAGS) = 0 AndAlso pr_ATTACH_TYPE = 1 Then
                rslt = True
                Exit For
            End If
        Next

        Return rslt
    End Function


    ''' <summary>
    ''' When isSent is True, the sender address and name come from the session account and
    ''' IsSentEmail is forced True; otherwise they come from the item, and IsSentEmail reflects the
    ''' active folder.
    ''' </summary>
    Public Function ToEmail(isSent As Boolean) As Email
        Dim mail = New Email()
        mail.MailFrom = GetSenderEmailAddress()
        If isSent Then
            mail.MailFrom = GetAccountEmailAddress()
        End If

        Dim recipients = New List(Of EmailRecipient)

        For Each recipient In GetRecipientEmailAddresses()
            recipients.Add(New EmailRecipient With {.Adress = recipient.Address, .Name = recipient.Name, .Type = recipient.Type})
        Next
        mail.SenderName = _EmailItem.SenderName
        If isSent Then
            mail.SenderName = GetAccountName()
        End If

        mail.IsSentEmail = IsSentEmail()
        If isSent Then
            mail.IsSentEmail = True
        End If

        mail.Recipients = recipients.ToArray()
        mail.MailObject = _EmailItem.Subject
        mail.BodyText = _EmailItem.Body
        mail.BodyHtml = _EmailItem.HTMLBody
        mail.MailId = GetMailId()
        mail.HasData = HasData()
        mail.Importance = GetImportance()
        Return mail
    End Function

    Public Function ToEmailData(incd As String) As List(Of UpdateMailData)
        Dim updateMailDatas = New List(Of UpdateMailData)
        ' Each attachment that passes the filter becomes one payload, tagged with the mail id and
        ' incd, whose data is the attachment's raw bytes in base64.
        For Each attachment As Outlook.Attachment In _EmailItem.Attachments
            Dim pr_ATTACH_TYPE As Object = attachment.PropertyAccessor.GetProperty(PR_ATTACH_METHOD)
            If attachment.PropertyAccessor.GetProperty(PR_ATTACH_FLAGS) = 0 AndAlso pr_ATTACH_TYPE = 1 Then
                Dim mailData = New UpdateMailData()
                mailData.MailId = GetMailId()
                mailData.Filename = attachment.FileName
                mailData.Type = "attachment"
                mailData.INCD = incd
                Dim bArray As Byte() = attachment.PropertyAccessor.GetProperty(PR_ATTACH_DATA_BIN)
                mailData.Data = Convert.ToBase64String(bArray)
                updateMailDatas.Add(mailData)
            End If
        Next

        ' The saved message copy is appended last; any failure while saving or reading it is
        ' discarded, and the attachment payloads are returned without it.
        Try
            updateMailDatas.Add(GetMSGFile(incd))
        Catch
        End Try

        Return updateMailDatas
    End Function

    Public Function GetMSGFile(incd As String) As UpdateMailData
        Dim mailData = New UpdateMailData()
        mailData.MailId = GetMailId()
        mailData.Filename = "mail.msg"
        mailData.Type = "attachment"
        mailData.INCD = incd
        ' The item is saved as a .msg file at a fixed name in the temp folder, read back whole
        ' into base64, and then deleted.
        Dim tempFile = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "mail.msg")

        _EmailItem.SaveAs(tempFile, Microsoft.Office.Interop.Outlook.OlSaveAsType.olMSG)
        Dim bArray As Byte() = IO.File.ReadAllBytes(tempFile)

        mailData.Data = Convert.ToBase64String(bArray)

        IO.File.Delete(tempFile)

        Return mailData
    End Function
End Class
