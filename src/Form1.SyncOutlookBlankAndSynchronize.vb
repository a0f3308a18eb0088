' Writes contact data into Outlook and runs a one- or two-profile sync from the form.
' SyncOutlookBlank matches an entry by email address and SyncOutlookBlank2 by company name; both
' pick the target folder from ComboBox2, merge the ComboBox3 category when CheckBox5 is checked,
' update the match or create a new contact, and add to CNT_OK on each save. Button6_Click checks
' the group and category options, then calls Sync for profile 1 and, when enabled, for profile 2.
' Before the second call it swaps usr, pwd and ComboBox1's selection, and restores the selection
' afterward. RefreshProgress shows syncResult in Label4 and the tray balloon, and startAnimation
' and StopAnimation switch Timer2 and restore the tray icon.
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Google.GData.Client
Imports Google.GData.Extensions
Imports Google.GData.Contacts
Imports System.Collections.Generic
Imports System.Drawing.Imaging
Imports Microsoft.Win32
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds ComboBox1's selected index while profile 2 runs with ComboBox5's index, so the user's
    ''' choice can be put back afterward.
    ''' </summary>
    Private savedFolderIndex As Integer
    ''' <summary>
    ''' Set to 1 or 2 just before each Sync call, together with usr and pwd.
    ''' </summary>
    Private currentProfile As Integer
    ''' <summary>
    ''' Reset to "Profile1 : " on each Button6 click, with "Profile2 : " appended before the second
    ''' run; the final text goes to Label4 and the balloon.
    ''' </summary>
    Private syncResult As String
    Private newGmailContacts As New List(Of Google.Contacts.Contact)

    ''' <summary>
    ''' CheckBox8 and RadioButton1 together enable the second profile, CheckBox3 enables the
    ''' balloon, and CheckBox2 requires a ComboBox4 selection before a sync starts.
    ''' </summary>
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Matches an incoming entry against the target folder by its first address, checking the
    ''' Email1, Email2 and Email3 slots in that order, then overwrites the match or creates a new
    ''' contact. Errors during lookup, update or creation are logged, and a failed entry is not
    ''' counted in CNT_OK.
    ''' </summary>
    Public Sub SyncOutlookBlank(ByVal Email1 As String, ByVal Email2 As String, ByVal Email3 As String, ByVal HomeAddress As String, ByVal HomeAddressStreet As String, ByVal HomeAddressCity As String, ByVal HomeAddressPostalCode As String, ByVal HomeAddressPostOfficeBox As String, ByVal HomeAddressState As String, ByVal HomeAddressCountry As String, ByVal BusinessAddress As String, ByVal BusinessAddressStreet As String, ByVal BusinessAddressCity As String, ByVal BusinessAddressPostalCode As String, ByVal BusinessAddressPostOfficeBox As String, ByVal BusinessAddressState As String, ByVal BusinessAddressCountry As String, ByVal MobileNumber As String, ByVal Home1Telephone As String, ByVal Home2Telephone As String, ByVal Business1Telephone As String, ByVal Business2Telephone As String, ByVal HomeFax As String, ByVal BusinessFax As String, ByVal webpage As String, ByVal jobti As String, ByVal comp As String, ByVal notes As String, ByVal Grpc As String, ByVal Pht As String)

        'Add and or Remove Group...'
        If CheckBox5.Checked And ComboBox3.Text IsNot Nothing Then
            ' An incoming group list that already contains the selected category is kept whole;
            ' otherwise it is replaced by that category alone. For example, with "Family"
            ' selected, "Friends,Family" stays as it is, but "Friends" becomes "Family". Contains
            ' tests substrings, so "Work" also matches "Workshop".
            If Grpc IsNot Nothing Then
                If Grpc.Contains(ComboBox3.SelectedItem.ToString) = False Then
                    Grpc = ComboBox3.SelectedItem.ToString
                End If
            Else
                Grpc = ComboBox3.SelectedItem.ToString
            End If
        End If


        Dim myContact As Outlook.ContactItem
        Dim Spt() As String = New String(2) {}
        Dim foundDest As Outlook.MAPIFolder
        Dim found As Boolean
        Dim myNameSpace As Outlook.NameSpace
        ' If the cached Outlook Application throws a COMException, a new Application is created
        ' and the namespace is fetched again. A second failure leaves this method, because nothing
        ' here catches it.
        Try
            myNameSpace = app.GetNamespace("MAPI")
        Catch Excep As System.Runtime.InteropServices.COMException
            app = New Outlook.ApplicationClass
            myNameSpace = app.GetNamespace("MAPI")
        End Try
        found = False
        ' "All Contacts" selects the default Contacts folder. Any other text must have the form
        ' "entryID,storeID", which Split turns into the two arguments of GetFolderFromID. Text
        ' without a comma makes Spt(1) throw outside any Try.
        If ComboBox2.Text = "All Contacts" Then
            foundDest = myNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts)
        Else
            Spt = ComboBox2.Text.Split(",")
            foundDest = myNameSpace.GetFolderFromID(Spt(0), Spt(1))
        End If

        Try
            myContact = Nothing
            ' Single quotes are doubled to keep the Find filter literal valid, so O'Neil is
            ' searched as O''Neil. An empty Email1 skips every lookup, so found stays False.
            If Email1 <> "" Then myContact = TryCast(foundDest.Items.Find("[Email1Address] = '" & Replace(Email1, "'", "''") & "'"), Outlook.ContactItem)
            If myContact IsNot Nothing Then
                found = True
            Else
                myContact = Nothing
                If Email1 <> "" Then
                    ' A match in the Email2 slot moves the incoming address into Email2 and blanks
                    ' Email1, so the writes below keep it in the same slot and clear
                    ' Email1Address. For example, incoming Email1 "a@x" and Email2 "b@x", matched
                    ' in Email2, end up as Email1 "" and Email2 "a@x", so "b@x" is dropped.
                    myContact = TryCast(foundDest.Items.Find("[Email2Address] = '" & Replace(Email1, "'", "''") & "'"), Outlook.ContactItem)
                    If myContact IsNot Nothing Then
                        Email2 = Email1
                        Email1 = ""
                        found = True
                    Else
                        myContact = Nothing
                        If Email1 <> "" Then
                            myContact = TryCast(foundDest.Items.Find("[Email3Address] = '" & Replace(Email1, "'", "''") & "'"), Outlook.ContactItem)
                            If myContact IsNot Nothing Then
                                Email3 = Email1
                                Email1 = ""
                                found = True
                            End If
                        End If
                    End If
                End If
            End If
            ' Reached only when all three incoming addresses are empty. Return leaves the whole
            ' Sub, so the insert block below never runs for such an entry.
            If Email1 = "" And Email2 = "" And Email3 = "" Then
                WriteErrorLog("  Contact Failed due to No Email and No Name.. in GMail")
                Return
            End If
            ' Every mapped field is overwritten, including with empty strings. FullName is left
            ' unchanged on update.
            If found = True Then
                myContact.JobTitle = jobti
                myContact.CompanyName = comp
                myContact.Body = notes
                myContact.WebPage = webpage
                myContact.Email1Address = Email1
                myContact.Email2Address = Email2
                myContact.Email3Address = Email3
                myContact.HomeAddress = HomeAddress
                myContact.HomeAddressStreet = HomeAddressStreet
                myContact.HomeAddressCity = HomeAddressCity
                myContact.HomeAddressPostalCode = HomeAddressPostalCode
                myContact.HomeAddressPostOfficeBox = HomeAddressPostOfficeBox
                myContact.HomeAddressState = HomeAddressState
                myContact.HomeAddressCountry = HomeAddressCountry
                myContact.BusinessAddress = BusinessAddress
                myContact.BusinessAddressStreet = BusinessAddressStreet
                myContact.BusinessAddressCity = BusinessAddressCity
                myContact.BusinessAddressPostalCode = BusinessAddressPostalCode
                myContact.BusinessAddressPostOfficeBox = BusinessAddressPostOfficeBox
                myContact.BusinessAddressState = BusinessAddressState
                myContact.BusinessAddressCountry = BusinessAddressCountry
                myContact.MobileTelephoneNumber = MobileNumber
                myContact.HomeTelephoneNumber = Home1Telephone
                myContact.Home2TelephoneNumber = Home2Telephone
                myContact.BusinessTelephoneNumber = Business1Telephone
                myContact.Business2TelephoneNumber = Business2Telephone
                myContact.BusinessFaxNumber = BusinessFax
                myContact.HomeFaxNumber = HomeFax
                ' An empty or Nothing Categories receives Grpc. Otherwise Grpc is appended after a
                ' comma unless the existing text already contains the selected category. For
                ' example, "Work" with "Family" selected becomes "Work,Family".
                If CheckBox5.Checked Then
                    If myContact.Categories IsNot Nothing Then
                        If myContact.Categories.Length <= 0 Then
                            myContact.Categories = Grpc
                        Else
                            If myContact.Categories.Contains(ComboBox3.Text) = False Then
                                myContact.Categories = myContact.Categories & "," & Grpc
                            End If
                        End If
                    Else
                        myContact.Categories = Grpc
                    End If
                End If
                myContact.Save()
                ' Counted only after Save returns; an exception jumps to the Catch and skips the
                ' increment.
                CNT_OK = CNT_OK + 1
            End If
        Catch ex As SystemException
            WriteErrorLog("Error at Updating Outlook Contact " & ex.Message)
        End Try

        Try
            If found = False Then
                ' CreateItem places the item in the default Contacts folder. It is saved first and
                ' then moved when the chosen folder is a different one, which is detected by
                ' comparing EntryIDs.
                myContact = app.CreateItem(Outlook.OlItemType.olContactItem)
                ' The full name is set explicitly empty, and the contact is identified by its
                ' addresses.
                myContact.FullName = ""
                myContact.JobTitle = jobti
                myContact.CompanyName = comp
                myContact.Body = notes
                myContact.WebPage = webpage
                myContact.Email1Address = Email1
                myContact.Email2Address = Email2
                myContact.Email3Address = Email3
                myContact.HomeAddress = HomeAddress
                myContact.HomeAddressStreet = HomeAddressStreet
                myContact.HomeAddressCity = HomeAddressCity
                myContact.HomeAddressPostalCode = HomeAddressPostalCode
                myContact.HomeAddressPostOfficeBox = HomeAddressPostOfficeBox
                myContact.HomeAddressState = HomeAddressState
                myContact.HomeAddressCountry = HomeAddressCountry
                myContact.BusinessAddress = BusinessAddress
                myContact.BusinessAddressStreet = BusinessAddressStreet
                myContact.BusinessAddressCity = BusinessAddressCity
                myContact.BusinessAddressPostalCode = BusinessAddressPostalCode
                myContact.BusinessAddressPostOfficeBox = BusinessAddressPostOfficeBox
                myContact.BusinessAddressState = BusinessAddressState
                myContact.BusinessAddressCountry = BusinessAddressCountry
                myContact.MobileTelephoneNumber = MobileNumber
                myContact.HomeTelephoneNumber = Home1Telephone
                myContact.Home2TelephoneNumber = Home2Telephone
                myContact.BusinessTelephoneNumber = Business1Telephone
                myContact.Business2TelephoneNumber = Business2Telephone
                myContact.BusinessFaxNumber = BusinessFax
                myContact.HomeFaxNumber = HomeFax
                ' A new contact gets Grpc as its whole category list, with no merging.
                If CheckBox5.Checked Then
                    myContact.Categories = Grpc
                End If
                myContact.Save()
                Dim myDEST As Outlook.MAPIFolder
                myDEST = myNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts)
                If (myDEST.EntryID <> foundDest.EntryID) Then
                    myContact.Move(foundDest)
                End If
                CNT_OK = CNT_OK + 1
            End If
        Catch ex As SystemException
            WriteErrorLog("Error at Inserting New Outlook Contact " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Company-name counterpart of SyncOutlookBlank for entries that carry no email addresses. It
    ''' writes no email fields on either update or insert, and otherwise follows the same folder,
    ''' category, save and counting steps.
    ''' </summary>
    Public Sub SyncOutlookBlank2(ByVal HomeAddress As String, ByVal HomeAddressStreet As String, ByVal HomeAddressCity As String, ByVal HomeAddressPostalCode As String, ByVal HomeAddressPostOfficeBox As String, ByVal HomeAddressState As String, ByVal HomeAddressCountry As String, ByVal BusinessAddress As String, ByVal BusinessAddressStreet As String, ByVal BusinessAddressCity As String, ByVal BusinessAddressPostalCode As String, ByVal BusinessAddressPostOfficeBox As String, ByVal BusinessAddressState As String, ByVal BusinessAddressCountry As String, ByVal MobileNumber As String, ByVal Home1Telephone As String, ByVal Home2Telephone As String, ByVal Business1Telephone As String, ByVal Business2Telephone As String, ByVal HomeFax As String, ByVal BusinessFax As String, ByVal webpage As String, ByVal jobti As String, ByVal comp As String, ByVal notes As String, ByVal Grpc As String, ByVal Pht As String)

        'Add and or Remove Group...'
        If CheckBox5.Checked And ComboBox3.Text IsNot Nothing Then
            If Grpc IsNot Nothing Then
                If Grpc.Contains(ComboBox3.SelectedItem.ToString) = False Then
                    Grpc = ComboBox3.SelectedItem.ToString
                End If
            Else
                Grpc = ComboBox3.SelectedItem.ToString
            End If
        End If


        Dim myContact As Outlook.ContactItem
        Dim Spt() As String = New String(2) {}
        Dim foundDest As Outlook.MAPIFolder
        Dim found As Boolean
        Dim myNameSpace As Outlook.NameSpace
        Try
            myNameSpace = app.GetNamespace("MAPI")
        Catch Excep As System.Runtime.InteropServices.COMException
            app = New Outlook.ApplicationClass
            myNameSpace = app.GetNamespace("MAPI")
        End Try
        found = False
        If ComboBox2.Text = "All Contacts" Then
            foundDest = myNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts)
        Else
            Spt = ComboBox2.Text.Split(",")
            foundDest = myNameSpace.GetFolderFromID(Spt(0), Spt(1))
        End If

        Try
            myContact = Nothing
            ' The Find literal uses double quotes, with embedded ones doubled, so Acme "One" is
            ' searched as Acme ""One"". The lookup runs even for an empty company, but the empty
            ' check below returns before anything is written.
            myContact = TryCast(foundDest.Items.Find("[CompanyName] = """ & Replace(comp, """", """""") & """"), Outlook.ContactItem)
            If myContact IsNot Nothing Then
                found = True
            End If

            ' Return inside the Try leaves the Sub, so no contact is created for an entry without
            ' a company.
            If comp = "" Then
                WriteErrorLog("  Contact Failed due to No Email and No Name and NoCompany.. in Gmail")
                Return
            End If
            If found = True Then
                myContact.JobTitle = jobti
                myContact.CompanyName = comp
                myContact.Body = notes
                myContact.WebPage = webpage
                myContact.HomeAddress = HomeAddress
                myContact.HomeAddressStreet = HomeAddressStreet
                myContact.HomeAddressCity = HomeAddressCity
                myContact.HomeAddressPostalCode = HomeAddressPostalCode
                myContact.HomeAddressPostOfficeBox = HomeAddressPostOfficeBox
                myContact.HomeAddressState = HomeAddressState
                myContact.HomeAddressCountry = HomeAddressCountry
                myContact.BusinessAddress = BusinessAddress
                myContact.BusinessAddressStreet = BusinessAddressStreet
                myContact.BusinessAddressCity = BusinessAddressCity
                myContact.BusinessAddressPostalCode = BusinessAddressPostalCode
                myContact.BusinessAddressPostOfficeBox = BusinessAddressPostOfficeBox
                myContact.BusinessAddressState = BusinessAddressState
                myContact.BusinessAddressCountry = BusinessAddressCountry
                myContact.MobileTelephoneNumber = MobileNumber
                myContact.HomeTelephoneNumber = Home1Telephone
                myContact.Home2TelephoneNumber = Home2Telephone
                myContact.BusinessTelephoneNumber = Business1Telephone
                myContact.Business2TelephoneNumber = Business2Telephone
                myContact.BusinessFaxNumber = BusinessFax
                myContact.HomeFaxNumber = HomeFax
                If CheckBox5.Checked Then
                    If myContact.Categories IsNot Nothing Then
                        If myContact.Categories.Length <= 0 Then
                            myContact.Categories = Grpc
                        Else
                            ' Same merge rule as the email variant: Grpc is appended only when the
                            ' selected category text is absent from the existing categories.
                            If myContact.Categories.Contains(ComboBox3.Text) = False Then
                                myContact.Categories = myContact.Categories & "," & Grpc
                            End If
                        End If
                    Else
                        myContact.Categories = Grpc
                    End If
                End If
                myContact.Save()
                CNT_OK = CNT_OK + 1
            End If
        Catch ex As SystemException
            WriteErrorLog("Error at Updating Outlook Contact " & ex.Message)
        End Try

        Try
            If found = False Then
                ' The new contact is created in the default Contacts folder and moved after Save
                ' when ComboBox2 names another folder.
                myContact = app.CreateItem(Outlook.OlItemType.olContactItem)
                myContact.FullName = ""
                myContact.JobTitle = jobti
                myContact.CompanyName = comp
                myContact.Body = notes
                myContact.WebPage = webpage
                myContact.HomeAddress = HomeAddress
                myContact.HomeAddressStreet = HomeAddressStreet
                myContact.HomeAddressCity = HomeAddressCity
                myContact.HomeAddressPostalCode = HomeAddressPostalCode
                myContact.HomeAddressPostOfficeBox = HomeAddressPostOfficeBox
                myContact.HomeAddressState = HomeAddressState
                myContact.HomeAddressCountry = HomeAddressCountry
                myContact.BusinessAddress = BusinessAddress
                myContact.BusinessAddressStreet = BusinessAddressStreet
                myContact.BusinessAddressCity = BusinessAddressCity
                myContact.BusinessAddressPostalCode = BusinessAddressPostalCode
                myContact.BusinessAddressPostOfficeBox = BusinessAddressPostOfficeBox
                myContact.BusinessAddressState = BusinessAddressState
                myContact.BusinessAddressCountry = BusinessAddressCountry
                myContact.MobileTelephoneNumber = MobileNumber
                myContact.HomeTelephoneNumber = Home1Telephone
                myContact.Home2TelephoneNumber = Home2Telephone
                myContact.BusinessTelephoneNumber = Business1Telephone
                myContact.Business2TelephoneNumber = Business2Telephone
                myContact.BusinessFaxNumber = BusinessFax
                myContact.HomeFaxNumber = HomeFax
                If CheckBox5.Checked Then
                    myContact.Categories = Grpc
                End If
                myContact.Save()
                Dim myDEST As Outlook.MAPIFolder
                myDEST = myNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts)
                If (myDEST.EntryID <> foundDest.EntryID) Then
                    myContact.Move(foundDest)
                End If
                CNT_OK = CNT_OK + 1
            End If
        Catch ex As SystemException
            WriteErrorLog("Error at Inserting New Outlook Contact " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Validates the category selections, then syncs profile 1 and, only when CheckBox8 and
    ''' RadioButton1 are both checked, profile 2. syncResult gathers the result text of both runs
    ''' for the label and the balloon.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' Validation ends the click before any credentials or counters change, so a rejected click
        ' leaves the form state as it was.
        If CheckBox2.Checked = True AndAlso (ComboBox4.Text Is Nothing Or ComboBox4.Text = "") Then
            MessageBox.Show("You have enabled Gmail Groups option but not selected any Group. Select one or Deselect Gmail groups checkbox ...", "Gmail Groups Not Selected", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        If CheckBox5.Checked = True AndAlso (ComboBox3.Text Is Nothing Or ComboBox3.Text = "") Then
            MessageBox.Show("Select a Outlook Category to sync or Deselect Outlook Categories checkbox ...", "Outlook Category Not Selected", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        ' newGmailContacts is cleared once before both runs, so entries from both profiles
        ' accumulate in one list.
        newGmailContacts.Clear()
        syncResult = "Profile1 : "
        ' Profile 1 credentials are copied into the shared usr and pwd before Sync is called.
        usr = usr1
        pwd = pwd1
        currentProfile = 1
        Sync()
        If CheckBox8.Checked = True And RadioButton1.Checked = True Then
            usr = usr2
            pwd = pwd2
            currentProfile = 2
            ' ComboBox1 is switched to profile 2's folder from ComboBox5 and disabled during the
            ' second run. It is then re-enabled and set back to the saved index.
            savedFolderIndex = ComboBox1.SelectedIndex
            ComboBox1.SelectedIndex = ComboBox5.SelectedIndex
            ComboBox1.Enabled = False
            syncResult = syncResult & "Profile2 : "
            Sync()
            ComboBox1.Enabled = True
            ComboBox1.SelectedIndex = savedFolderIndex
            ' The second run refreshes the label and balloon here, and the lines after End If
            ' refresh them again, which also covers the single-profile path.
            Label4.Text = syncResult
            RefreshProgress()
        End If
        Label4.Text = syncResult
        RefreshProgress()
    End Sub
    ''' <summary>
    ''' Repaints the form, copies Label4's text into the balloon and shows the balloon when
    ''' CheckBox3 is checked.
    ''' </summary>
    Sub RefreshProgress()
        Me.Refresh()
        Me.Update()
        ' DoEvents processes pending window messages, so other handlers, including clicks, can run
        ' before this returns during a long sync.
        Application.DoEvents()
        NotifyIcon1.BalloonTipText = Label4.Text
        Label4.Update()
        Try
            If (CheckBox3.Checked = True) Then
                ' The argument is a timeout in milliseconds. Any exception from showing the
                ' balloon is ignored, so a failed notification does not stop the sync.
                NotifyIcon1.ShowBalloonTip(10)
            End If
        Catch ex As Exception
        End Try
        ContextMenuStrip1.Update()
    End Sub
    Sub startAnimation()
        ' Enabling Timer2 starts its Tick events. StopAnimation disables it again.
        Timer2.Enabled = True
    End Sub
    Sub StopAnimation()
        ' The design-time NotifyIcon1 icon is reloaded from the form's resources, which restores
        ' the tray icon before the timer is stopped.
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Timer2.Enabled = False
    End Sub
End Class
