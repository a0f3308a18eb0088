' Copies Outlook contacts into shared row arrays, and writes one contact's fields back to Outlook.
' GetAllOutlookContactsGroup reads either the single folder named in ComboBox2.Text or every
' folder listed in ComboBox2 from index 1. Only items matching the category selected in ComboBox3
' are read. Each contact becomes one row of contactRows plus the same index in the outlookEntryIds
' and name arrays, and cnt is left at the last filled row. SyncOutlook updates the contact that
' FindOutlookContact matches by name, or creates a new one and moves it into the chosen folder,
' counting each save in CNT_OK. Both methods share the Outlook application in app and choose their
' folder path from ComboBox1 and ComboBox2.
Imports System.Net.Mail
Imports Microsoft.Office.Interop
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports System.IO
Imports System.Runtime.InteropServices
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The selected item is the category text used in the Restrict filter when reading, and the
    ''' category SyncOutlook falls back to when writing.
    ''' </summary>
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' When checked, SyncOutlook writes Grpc into the contact's Categories; when unchecked,
    ''' Categories on existing and new contacts are left as they are.
    ''' </summary>
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' SyncOutlook adds one for each contact it saves, on both the update and the create path, and
    ''' does not reset it.
    ''' </summary>
    Dim CNT_OK As Integer 'counter used to display how many contacts have been synced

    ''' <summary>
    ''' Reads Outlook contacts into contactRows and the name and EntryID arrays, one row per contact
    ''' starting at row 1, so row 0 is never filled. It always returns 1. On return, cnt holds the
    ''' number of the last filled row.
    ''' </summary>
    Public Function GetAllOutlookContactsGroup()
        'simple function to read from Outlook and store contact data in some variables
        'this function is different then the other GetAllOutlookContacts to process the wonky categories
        'when only 1 category or multiple categories present
        Dim x As Integer
        x = 1
        ' Row index of the last written contact; it is incremented before a row is filled, so the
        ' first contact lands in row 1.
        Dim cnt_fix As Integer
        Dim Olc As Outlook.ContactItem 'declaring variable for the contact details
        ' The three-element array is replaced by the Split result before it is read.
        Dim folderIds As String() = New String(2) {}
        Dim Oufold As Outlook.MAPIFolder 'folder variable

        'I realy was working 2 days to figure out how to properly change this syntax to avoid syncing unecessary contacts (contacts with no categories or categories not present in the combobox3 list)
        Dim myns As Outlook.NameSpace 'variable containing the outlook namespace

        ' Reuses app when it exists; a COMException from the existing instance makes a fresh
        ' Outlook.Application and asks it for the namespace again.
        Try
            'try to get the default mapi namespace (god knows what happens otherwise)
            If app Is Nothing Then app = New Outlook.Application
            myns = app.GetNamespace("MAPI")
        Catch exCOM As System.Runtime.InteropServices.COMException
            app = New Outlook.Application
            myns = app.GetNamespace("MAPI")
        End Try
        ' Two paths: a single folder taken from ComboBox2.Text, or every folder listed in
        ' ComboBox2's items when "All Contacts" is chosen.
        If ComboBox1.Text <> "All Contacts" Then
            folderIds = ComboBox2.Text.Split(",")
            ' ComboBox2 holds "EntryID,StoreID" pairs, and GetFolderFromID takes them in that
            ' order. A value without a comma makes folderIds(1) go out of range.
            Oufold = myns.GetFolderFromID(folderIds(0), folderIds(1))

            'clear the array before beginning to read any categories
            ClearContactRows()
            ' Reset so that a folder with no matching contacts leaves cnt at 0 for callers.
            cnt = 0
            Dim Olcx As Outlook.Items
            Try
                ' Apostrophes in the category are doubled so the quoted filter stays well formed,
                ' e.g. Bob's becomes [Categories] = 'Bob''s'.
                Olcx = Oufold.Items.Restrict("[Categories] = '" & Replace(ComboBox3.SelectedItem.ToString, "'", "''") & "'") 'restrict only to categories specified
            Catch nullex2a As NullReferenceException
                ' Reached when ComboBox3 has no selection: SelectedItem is Nothing, ToString
                ' throws, and every item in the folder is read unfiltered.
                Olcx = Oufold.Items 'get all the contacts nomatter what
            End Try
            ' Outlook Items collections are 1-based, so the loop runs from 1 to Count inclusive.
            For x = 1 To Olcx.Count 'loop through all contacts
                Try
                    ' Non-contact items such as distribution lists use up an index x but no row,
                    ' so x and cnt_fix can differ: items contact, list, contact give rows 1 and 2
                    ' while the label reaches 3/3.
                    If TypeOf Olcx.Item(x) Is Outlook.ContactItem Then 'only writing the code for contacts
                        Olc = TryCast(Olcx.Item(x), Outlook.ContactItem)
                        Try
                            If Not Olc Is Nothing Then
                                cnt_fix = cnt_fix + 1
                                Label4.Text = "Fetching Outlook Contact " & x.ToString & "/" & Olcx.Count.ToString
                                RefreshProgress() 'the refresh is good to show the linecounter in label4 when fetching from outlook
                                ' Column layout: 0 full name, 1-3 e-mails, 4-10 home address,
                                ' 11-17 business address, 18-22 phones, 23 business fax, 24 home
                                ' fax, 25 web page, 26 title, 27-29 first/middle/last, 30 suffix,
                                ' 31 job title, 32 company, 33 notes, 34 categories, 36 FileAs.
                                ' Column 35 is not written here.
                                contactRows(cnt_fix, 0) = Olc.FullName
                                contactRows(cnt_fix, 27) = Olc.FirstName
                                contactRows(cnt_fix, 28) = Olc.MiddleName
                                contactRows(cnt_fix, 29) = Olc.LastName
                                ' These arrays share the row index with contactRows, so index n in
                                ' each describes the same contact as row n.
                                outlookEntryIds(cnt_fix) = Olc.EntryID
                                outlookFirstNames(cnt_fix) = Olc.FirstName
                                outlookMiddleNames(cnt_fix) = Olc.MiddleName
                                outlookLastNames(cnt_fix) = Olc.LastName
                                contactRows(cnt_fix, 1) = Olc.Email1Address
                                contactRows(cnt_fix, 2) = Olc.Email2Address
                                contactRows(cnt_fix, 3) = Olc.Email3Address
                                contactRows(cnt_fix, 4) = Olc.HomeAddress
                                contactRows(cnt_fix, 5) = Olc.HomeAddressStreet
                                contactRows(cnt_fix, 6) = Olc.HomeAddressCity
                                contactRows(cnt_fix, 7) = Olc.HomeAddressPostalCode
                                contactRows(cnt_fix, 8) = Olc.HomeAddressPostOfficeBox
                                contactRows(cnt_fix, 9) = Olc.HomeAddressState
                                contactRows(cnt_fix, 10) = Olc.HomeAddressCountry
                                contactRows(cnt_fix, 11) = Olc.BusinessAddress
                                contactRows(cnt_fix, 12) = Olc.BusinessAddressStreet
                                contactRows(cnt_fix, 13) = Olc.BusinessAddressCity
                                contactRows(cnt_fix, 14) = Olc.BusinessAddressPostalCode
                                contactRows(cnt_fix, 15) = Olc.BusinessAddressPostOfficeBox
                                contactRows(cnt_fix, 16) = Olc.BusinessAddressState
                                contactRows(cnt_fix, 17) = Olc.BusinessAddressCountry
                                contactRows(cnt_fix, 18) = Olc.MobileTelephoneNumber
                                contactRows(cnt_fix, 19) = Olc.HomeTelephoneNumber
                                contactRows(cnt_fix, 20) = Olc.Home2TelephoneNumber
                                contactRows(cnt_fix, 21) = Olc.BusinessTelephoneNumber
                                contactRows(cnt_fix, 22) = Olc.Business2TelephoneNumber
                                contactRows(cnt_fix, 23) = Olc.BusinessFaxNumber
                                contactRows(cnt_fix, 24) = Olc.HomeFaxNumber
                                ' VB string equality treats Nothing as "", so a missing web page
                                ' also takes the Else branch and the column holds "" instead of
                                ' Nothing.
                                If Not Olc.WebPage = "" Then
                                    contactRows(cnt_fix, 25) = Olc.WebPage
                                Else
                                    contactRows(cnt_fix, 25) = ""
                                End If
                                contactRows(cnt_fix, 26) = Olc.Title
                                contactRows(cnt_fix, 30) = Olc.Suffix
                                contactRows(cnt_fix, 31) = Olc.JobTitle
                                contactRows(cnt_fix, 32) = Olc.CompanyName
                                contactRows(cnt_fix, 33) = Olc.Body
                                contactRows(cnt_fix, 34) = Olc.Categories
                                contactRows(cnt_fix, 36) = Olc.FileAs
                                ' Set only after every field is copied, so cnt tracks the last row
                                ' whose copy finished.
                                cnt = cnt_fix
                                If Not Olc Is Nothing Then
                                    ' Releases the COM wrapper per contact so a long loop does not
                                    ' hold one Outlook reference per item until garbage
                                    ' collection.
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(Olc)
                                    Olc = Nothing
                                End If
                            End If
                        Catch excom As System.Runtime.InteropServices.COMException
                            ' A COM failure on one contact is logged and the loop moves on; any
                            ' other exception is ignored.
                            WriteErrorLog("Error Fetching Contact : " & excom.Message)
                        Catch ex As Exception
                        End Try
                    End If
                Catch excom1 As System.Runtime.InteropServices.COMException
                    ' Covers failures while fetching the item or testing its type, outside the
                    ' inner Try.
                    WriteErrorLog("Error1a Fetching Contact : " & excom1.Message)
                End Try
            Next
        Else
            ' Reset once before the folder loop, not per folder, so rows from later folders follow
            ' on from earlier ones.
            cnt_fix = 0
            ClearContactRows()
            cnt = 0
            ' Starts at item 1, so ComboBox2's item 0 is never read. With 3 matching contacts in
            ' the first folder read and 2 in the next, rows 1-5 are filled and cnt ends at 5.
            For c = 1 To ComboBox2.Items.Count - 1
                folderIds = ComboBox2.Items(c).ToString.Split(",")
                ' Each item is an "EntryID,StoreID" pair, split the same way as in the
                ' single-folder path.
                Oufold = myns.GetFolderFromID(folderIds(0), folderIds(1))
                Dim Olcx As Outlook.Items
                Try
                    Olcx = Oufold.Items.Restrict("[Categories] = '" & Replace(ComboBox3.SelectedItem.ToString, "'", "''") & "'") 'restrict only to categories specified
                Catch nullex2a As NullReferenceException
                    Olcx = Oufold.Items 'get all the contacts nomatter what
                End Try
                For x = 1 To Olcx.Count
                    Try
                        If TypeOf Olcx.Item(x) Is Outlook.ContactItem Then 'only writing the code for contacts
                            Olc = TryCast(Olcx.Item(x), Outlook.ContactItem)
                            ' The counter shows the position within the current folder, so it
                            ' restarts for each folder.
                            Label4.Text = "Fetching Outlook Contact " & x.ToString & "/" & Olcx.Count.ToString
                            RefreshProgress()
                            Try ' Check Again for Item
                                If Not Olc Is Nothing Then
                                    cnt_fix = cnt_fix + 1
                                    contactRows(cnt_fix, 0) = Olc.FullName
                                    contactRows(cnt_fix, 27) = Olc.FirstName
                                    contactRows(cnt_fix, 28) = Olc.MiddleName
                                    contactRows(cnt_fix, 29) = Olc.LastName
                                    outlookEntryIds(cnt_fix) = Olc.EntryID
                                    outlookFirstNames(cnt_fix) = Olc.FirstName
                                    outlookMiddleNames(cnt_fix) = Olc.MiddleName
                                    outlookLastNames(cnt_fix) = Olc.LastName
                                    contactRows(cnt_fix, 1) = Olc.Email1Address
                                    contactRows(cnt_fix, 2) = Olc.Email2Address
                                    contactRows(cnt_fix, 3) = Olc.Email3Address
                                    contactRows(cnt_fix, 4) = Olc.HomeAddress
                                    contactRows(cnt_fix, 5) = Olc.HomeAddressStreet
                                    contactRows(cnt_fix, 6) = Olc.HomeAddressCity
                                    contactRows(cnt_fix, 7) = Olc.HomeAddressPostalCode
                                    contactRows(cnt_fix, 8) = Olc.HomeAddressPostOfficeBox
                                    contactRows(cnt_fix, 9) = Olc.HomeAddressState
                                    contactRows(cnt_fix, 10) = Olc.HomeAddressCountry
                                    contactRows(cnt_fix, 11) = Olc.BusinessAddress
                                    contactRows(cnt_fix, 12) = Olc.BusinessAddressStreet
                                    contactRows(cnt_fix, 13) = Olc.BusinessAddressCity
                                    contactRows(cnt_fix, 14) = Olc.BusinessAddressPostalCode
                                    contactRows(cnt_fix, 15) = Olc.BusinessAddressPostOfficeBox
                                    contactRows(cnt_fix, 16) = Olc.BusinessAddressState
                                    contactRows(cnt_fix, 17) = Olc.BusinessAddressCountry
                                    contactRows(cnt_fix, 18) = Olc.MobileTelephoneNumber
                                    contactRows(cnt_fix, 19) = Olc.HomeTelephoneNumber
                                    contactRows(cnt_fix, 20) = Olc.Home2TelephoneNumber
                                    contactRows(cnt_fix, 21) = Olc.BusinessTelephoneNumber
                                    contactRows(cnt_fix, 22) = Olc.Business2TelephoneNumber
                                    contactRows(cnt_fix, 23) = Olc.BusinessFaxNumber
                                    contactRows(cnt_fix, 24) = Olc.HomeFaxNumber
                                    If Not Olc.WebPage = "" Then
                                        contactRows(cnt_fix, 25) = Olc.WebPage
                                    Else
                                        contactRows(cnt_fix, 25) = ""
                                    End If
                                    contactRows(cnt_fix, 26) = Olc.Title
                                    contactRows(cnt_fix, 30) = Olc.Suffix
                                    contactRows(cnt_fix, 31) = Olc.JobTitle
                                    contactRows(cnt_fix, 32) = Olc.CompanyName
                                    contactRows(cnt_fix, 33) = Olc.Body
                                    contactRows(cnt_fix, 34) = Olc.Categories
                                    contactRows(cnt_fix, 36) = Olc.FileAs
                                    cnt = cnt_fix
                                    If Not Olc Is Nothing Then
                                        ' Olc is not set to Nothing here; the next iteration's
                                        ' TryCast replaces it.
                                        System.Runtime.InteropServices.Marshal.ReleaseComObject(Olc)
                                    End If
                                End If
                            Catch nullex2 As NullReferenceException
                            Catch excom As System.Runtime.InteropServices.COMException
                                WriteErrorLog("Error Fetching Contact : " & excom.Message)
                            Catch ex As Exception
                            End Try
                        End If
                    Catch nullex1a As NullReferenceException
                    Catch excom1 As System.Runtime.InteropServices.COMException
                        WriteErrorLog("Error1 Fetching Contact : " & excom1.Message)
                    Catch ex1 As System.SystemException
                    End Try
                Next
            Next
        End If
        ' The result is constant; callers learn how many rows were filled from cnt, not from this
        ' value.
        Return 1
    End Function

    ''' <summary>
    ''' Writes one contact to Outlook. Parameters map to contact properties in the same order as the
    ''' read columns, with pref as Title and Grpc as the category text. A name match is updated in
    ''' place; otherwise a new contact is created.
    ''' </summary>
    Public Sub SyncOutlook(ByVal FullName As String, ByVal Email1 As String, ByVal Email2 As String, ByVal Email3 As String, ByVal HomeAddress As String, ByVal HomeAddressStreet As String, ByVal HomeAddressCity As String, ByVal HomeAddressPostalCode As String, ByVal HomeAddressPostOfficeBox As String, ByVal HomeAddressState As String, ByVal HomeAddressCountry As String, ByVal BusinessAddress As String, ByVal BusinessAddressStreet As String, ByVal BusinessAddressCity As String, ByVal BusinessAddressPostalCode As String, ByVal BusinessAddressPostOfficeBox As String, ByVal BusinessAddressState As String, ByVal BusinessAddressCountry As String, ByVal MobileNumber As String, ByVal Home1Telephone As String, ByVal Home2Telephone As String, ByVal Business1Telephone As String, ByVal Business2Telephone As String, ByVal HomeFax As String, ByVal BusinessFax As String, ByVal webpage As String, ByVal pref As String, ByVal first As String, ByVal middle As String, ByVal last As String, ByVal suff As String, ByVal jobti As String, ByVal comp As String, ByVal notes As String, ByVal Grpc As String, ByVal Pht As String)

        ' Replaces Grpc with ComboBox3's selection unless Grpc already contains it: with selection
        ' "Friends", "Work,Friends" stays as it is while "Work" becomes "Friends". A Nothing Grpc
        ' also becomes the selection.
        If CheckBox5.Checked = False And ComboBox3.Text Is Nothing Then
            If Grpc IsNot Nothing Then
                If Grpc.Contains(ComboBox3.SelectedItem.ToString) = False Then Grpc = ComboBox3.SelectedItem.ToString
            Else
                Grpc = ComboBox3.SelectedItem.ToString
            End If
        End If

        Dim Oli As Outlook.ContactItem
        Dim default_folder As Outlook.MAPIFolder
        Dim already_there As Boolean
        Dim folderIds As String() = New String(2) {}
        Dim Oufold As Outlook.MAPIFolder
        Dim myns As Outlook.NameSpace  'variable containing the outlook namespace

        ' Unlike the reader, this assumes app already exists; only a COMException leads to a new
        ' Outlook.Application.
        Try
            'try to get the default mapi namespace (god knows what happens otherwise)
            myns = app.GetNamespace("MAPI")
        Catch exCOM As System.Runtime.InteropServices.COMException
            app = New Outlook.Application
            myns = app.GetNamespace("MAPI")
        End Try

        already_there = False

        ' Oufold is the destination only for newly created contacts; an updated contact stays in
        ' whichever folder holds it.
        If ComboBox1.Text = "All Contacts" Then
            Oufold = myns.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts)
        Else
            folderIds = ComboBox2.Text.Split(",")
            Oufold = myns.GetFolderFromID(folderIds(0), folderIds(1))
        End If

        Try
            ' FindOutlookContact looks up an existing entry from first, middle and last name. Oli is
            ' Nothing when none is found.
            Oli = FindOutlookContact(first, middle, last, myns)
            ' Marking already_there here, before any property is set, means a later failure during
            ' the update still stops a duplicate from being created below.
            If Not Oli Is Nothing Then ' Check Again for Item
                already_there = True
                Oli.Title = pref
                Oli.FirstName = first
                Oli.MiddleName = middle
                Oli.LastName = last
                Oli.Suffix = suff
                Oli.JobTitle = jobti
                Oli.CompanyName = comp
                Oli.Body = notes
                Oli.WebPage = webpage
                Oli.Email1Address = Email1
                Oli.Email2Address = Email2
                Oli.Email3Address = Email3
                Oli.HomeAddress = HomeAddress
                Oli.HomeAddressStreet = HomeAddressStreet
                Oli.HomeAddressCity = HomeAddressCity
                Oli.HomeAddressPostalCode = HomeAddressPostalCode
                Oli.HomeAddressPostOfficeBox = HomeAddressPostOfficeBox
                Oli.HomeAddressState = HomeAddressState
                Oli.HomeAddressCountry = HomeAddressCountry
                Oli.BusinessAddress = BusinessAddress
                Oli.BusinessAddressStreet = BusinessAddressStreet
                Oli.BusinessAddressCity = BusinessAddressCity
                Oli.BusinessAddressPostalCode = BusinessAddressPostalCode
                Oli.BusinessAddressPostOfficeBox = BusinessAddressPostOfficeBox
                Oli.BusinessAddressState = BusinessAddressState
                Oli.BusinessAddressCountry = BusinessAddressCountry
                Oli.MobileTelephoneNumber = MobileNumber
                Oli.HomeTelephoneNumber = Home1Telephone
                Oli.Home2TelephoneNumber = Home2Telephone
                Oli.BusinessTelephoneNumber = Business1Telephone
                Oli.Business2TelephoneNumber = Business2Telephone
                Oli.BusinessFaxNumber = BusinessFax
                Oli.HomeFaxNumber = HomeFax

                If CheckBox5.Checked = True Then
                    ' Merges categories rather than overwriting them. Empty becomes Grpc; "Work"
                    ' with ComboBox3 "Friends" and Grpc "Friends" becomes "Work,Friends". Contains
                    ' is a substring test, so "Friend" already counts as present in "Friends" and
                    ' nothing is appended.
                    If Oli.Categories IsNot Nothing Then
                        If Oli.Categories.Length <= 0 Then
                            Oli.Categories = Grpc
                        ElseIf Oli.Categories.Contains(ComboBox3.Text) = False Then
                            Oli.Categories = Oli.Categories & "," & Grpc
                        End If
                    Else
                        Oli.Categories = Grpc
                    End If
                End If

                ' CNT_OK rises only after Save returns, so a failed save is logged below and not
                ' counted.
                Oli.Save()
                CNT_OK = CNT_OK + 1
            End If
        Catch ex As Exception ' Item was not in Categorie
            WriteErrorLog("Error at Updating Outlook Contact " & ex.Message)
        End Try

        'Add the contact to a different Category by adding an entry to another Folder.
        If already_there = False Then
            ' CreateItem makes the contact in the default Contacts folder; it is moved afterwards
            ' if another folder was chosen.
            Oli = app.CreateItem(Outlook.OlItemType.olContactItem)
            Oli.Title = pref
            Oli.FirstName = first
            Oli.MiddleName = middle
            Oli.LastName = last
            Oli.Suffix = suff
            Oli.JobTitle = jobti
            Oli.CompanyName = comp
            Oli.Body = notes
            Oli.WebPage = webpage
            Oli.Email1Address = Email1
            Oli.Email2Address = Email2
            Oli.Email3Address = Email3
            Oli.HomeAddress = HomeAddress
            Oli.HomeAddressStreet = HomeAddressStreet
            Oli.HomeAddressCity = HomeAddressCity
            Oli.HomeAddressPostalCode = HomeAddressPostalCode
            Oli.HomeAddressPostOfficeBox = HomeAddressPostOfficeBox
            Oli.HomeAddressState = HomeAddressState
            Oli.HomeAddressCountry = HomeAddressCountry
            Oli.BusinessAddress = BusinessAddress
            Oli.BusinessAddressStreet = BusinessAddressStreet
            Oli.BusinessAddressCity = BusinessAddressCity
            Oli.BusinessAddressPostalCode = BusinessAddressPostalCode
            Oli.BusinessAddressPostOfficeBox = BusinessAddressPostOfficeBox
            Oli.BusinessAddressState = BusinessAddressState
            Oli.BusinessAddressCountry = BusinessAddressCountry
            Oli.MobileTelephoneNumber = MobileNumber
            Oli.HomeTelephoneNumber = Home1Telephone
            Oli.Home2TelephoneNumber = Home2Telephone
            Oli.BusinessTelephoneNumber = Business1Telephone
            Oli.Business2TelephoneNumber = Business2Telephone
            Oli.BusinessFaxNumber = BusinessFax
            Oli.HomeFaxNumber = HomeFax

            ' A new contact has no categories to merge, so Grpc is assigned whole.
            If CheckBox5.Checked = True Then
                Oli.Categories = Grpc
            End If

            ' Saved before the move so the item exists in the store when Move runs.
            Oli.Save()

            default_folder = myns.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts)

            ' Compares EntryIDs so no move happens when the chosen folder is the default Contacts
            ' folder.
            If Not default_folder.EntryID = Oufold.EntryID Then Oli.Move(Oufold)
            CNT_OK = CNT_OK + 1
        End If
    End Sub

End Class
