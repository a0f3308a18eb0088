' Copies Outlook contact data through the Outlook interop into form-level string arrays. ComboBox1
' chooses whether to scan only the folder named by ComboBox2's text or every folder listed in
' ComboBox2. Each folder entry holds an entry ID and a store ID, which are passed to
' GetFolderFromID. For each item that is a ContactItem, the method fills one row of contactRows
' and the same row of the four name and ID arrays, shows progress in Label4, and leaves cnt at the
' last fully read row. A lastfieldname marker moves through the fields so that a COM failure can
' be logged with the point reached.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Its items are "entryId,storeId" strings. In single-folder mode its Text is split the same
    ''' way, and the all-folders loop reads items from index 1 upward.
    ''' </summary>
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Only its exact text "All Contacts" switches GetAllOutlookContacts into the loop over every
    ''' ComboBox2 item. Any other text means a single folder.
    ''' </summary>
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Shows "Fetching Outlook Contact n/total" for each contact read. Here n is the item position
    ''' in the current folder, not the running row count.
    ''' </summary>
    Friend WithEvents Label4 As System.Windows.Forms.Label

    ''' <summary>
    ''' The bounds give 10000 rows (0-9999) and 43 columns (0-42). Row 0 is left unused, so at most
    ''' 9999 contacts fit before an index error.
    ''' </summary>
    Dim contactRows(9999, 42) As String
    Dim outlookFirstNames(9999) As String
    Dim outlookMiddleNames(9999) As String
    Dim outlookLastNames(9999) As String
    Dim outlookEntryIds(9999) As String
    ''' <summary>
    ''' Holds the index of the last row whose fields were all read. Because rows start at 1, it
    ''' equals the number of contacts stored when no contact fails partway.
    ''' </summary>
    Dim cnt As Integer

    ''' <summary>
    ''' Reads Outlook contacts into the form's arrays, one row per contact, and always returns 1.
    ''' Rows start at 1, and row 0 is never written. contactRows and the name arrays must already be
    ''' large enough for every contact read, because nothing here resizes them.
    ''' </summary>
    Function GetAllOutlookContacts()
        ' i3 is the next row to fill and starts at 0 as an uninitialised local Integer. In
        ' single-folder mode nothing resets it, so the first contact goes to row 1.
        Dim i3, ContKtr As Integer
        ContKtr = 1
        Dim folderIds(2) As String
        ' Records the last field stored for the current contact and is written to the error log
        ' when a COMException occurs. Because it is set after each assignment, the failing field
        ' is the one that follows it in the read order.
        Dim lastfieldname As String
        Dim ContactItem As Outlook.ContactItem
        Dim MyFolder As Outlook.MAPIFolder
        Dim myNameSpace As Outlook.NameSpace
        lastfieldname = ""
        ' Get the NameSpace.
        Try
            ' The Outlook application object is reused across calls when it already exists.
            If app Is Nothing Then
                app = New Outlook.Application
            End If
            myNameSpace = app.GetNamespace("MAPI")
        Catch comex As COMException

            ' Reached when GetNamespace fails with a COMException. A fresh Application is created
            ' and the namespace is requested again. A failure on this retry is not caught here.
            app = New Outlook.Application
            myNameSpace = app.GetNamespace("MAPI")
        End Try

        ' The comparison is exact and case-sensitive under the default Option Compare Binary. Any
        ' other text selects the single-folder branch.
        If ComboBox1.Text <> "All Contacts" Then
            ' The entry must contain the folder entry ID and the store ID separated by a comma.
            ' Without a comma, folderIds(1) is out of range. Errors from GetFolderFromID are not
            ' caught in this method.
            folderIds = ComboBox2.Text.Split(",")
            ' For a ComboBox2 text "A,B", folderIds(0) is "A" (the folder entry ID) and
            ' folderIds(1) is "B" (the store ID).
            MyFolder = myNameSpace.GetFolderFromID(folderIds(0), folderIds(1))
            ' The clear step and the cnt reset run only after the folder lookup succeeds. If
            ' GetFolderFromID throws, the rows from the previous run stay in place.
            ClearContactRows()
            cnt = 0

            ' Outlook item collections are 1-based, so the loop runs from 1 to Count inclusive.
            ' Count is read again on each progress update.
            For ContKtr = 1 To MyFolder.Items.Count
                Try
                    ' Each item is fetched twice, once for the type test and once for the cast.
                    ' Items that are not contacts, such as distribution lists, are skipped without
                    ' using a row.
                    If TypeOf MyFolder.Items.Item(ContKtr) Is Outlook.ContactItem Then
                        ContactItem = TryCast(MyFolder.Items.Item(ContKtr), Outlook.ContactItem)
                        Try
                            If Not ContactItem Is Nothing Then
                                ' Rows are given only to real contacts. For five items where item
                                ' 2 is not a contact, the contacts land in rows 1-4 and the label
                                ' still shows 1/5 to 5/5.
                                i3 = i3 + 1
                                Label4.Text = "Fetching Outlook Contact " + ContKtr.ToString + "/" + MyFolder.Items.Count.ToString
                                ' The label update and RefreshProgress run for each contact before
                                ' any field is read.
                                RefreshProgress()
                                ' "start" marks that the row index was taken but no field was
                                ' stored yet.
                                lastfieldname = "start"
                                ' Column layout of contactRows: 0 full name, 1-3 e-mails, 4-10 home
                                ' address, 11-17 business address, 18-24 phones and faxes, 25 web
                                ' page, 26 title, 27-29 first/middle/last, 30 suffix, 31 job
                                ' title, 32 company, 33 notes, 34 categories, 36 file-as. Column
                                ' 35 is not written here. Any code that reads these columns
                                ' depends on this order.
                                contactRows(i3, 0) = ContactItem.FullName
                                lastfieldname = "fullname"
                                contactRows(i3, 27) = ContactItem.FirstName
                                lastfieldname = "firstname"
                                contactRows(i3, 28) = ContactItem.MiddleName
                                lastfieldname = "middle name"
                                contactRows(i3, 29) = ContactItem.LastName
                                lastfieldname = "lastname"
                                ' outlookEntryIds, outlookFirstNames, outlookMiddleNames and
                                ' outlookLastNames use the same row index as contactRows, so row i3
                                ' in every array refers to the same contact.
                                outlookEntryIds(i3) = ContactItem.EntryID
                                lastfieldname = "contact"
                                outlookFirstNames(i3) = ContactItem.FirstName
                                lastfieldname = "nmfirstname"
                                outlookMiddleNames(i3) = ContactItem.MiddleName
                                lastfieldname = "nmmoddlename"
                                outlookLastNames(i3) = ContactItem.LastName
                                lastfieldname = "nmlastname"
                                contactRows(i3, 1) = ContactItem.Email1Address
                                lastfieldname = "email1address"
                                contactRows(i3, 2) = ContactItem.Email2Address
                                lastfieldname = "email2address"

                                contactRows(i3, 3) = ContactItem.Email3Address
                                lastfieldname = "email3address"
                                contactRows(i3, 4) = ContactItem.HomeAddress
                                lastfieldname = "homeaddress"
                                contactRows(i3, 5) = ContactItem.HomeAddressStreet
                                lastfieldname = "homeaddressst"
                                contactRows(i3, 6) = ContactItem.HomeAddressCity
                                lastfieldname = "homeaddresscity"
                                contactRows(i3, 7) = ContactItem.HomeAddressPostalCode
                                lastfieldname = "homeaddresspostalcode"
                                contactRows(i3, 8) = ContactItem.HomeAddressPostOfficeBox
                                lastfieldname = "homeaddresspostofficebox"
                                contactRows(i3, 9) = ContactItem.HomeAddressState
                                lastfieldname = "homeaddressstate"
                                contactRows(i3, 10) = ContactItem.HomeAddressCountry
                                lastfieldname = "homeaddresscountry"
                                contactRows(i3, 11) = ContactItem.BusinessAddress
                                lastfieldname = "BusinessAddress"
                                contactRows(i3, 12) = ContactItem.BusinessAddressStreet
                                lastfieldname = "BusinessAddressst"
                                contactRows(i3, 13) = ContactItem.BusinessAddressCity
                                lastfieldname = "BusinessaddressCity"
                                contactRows(i3, 14) = ContactItem.BusinessAddressPostalCode
                                lastfieldname = "businessAddressPostalCode"
                                contactRows(i3, 15) = ContactItem.BusinessAddressPostOfficeBox
                                lastfieldname = "BusinessAddressPostofficebox"
                                contactRows(i3, 16) = ContactItem.BusinessAddressState
                                lastfieldname = "Businessaddressstate"
                                contactRows(i3, 17) = ContactItem.BusinessAddressCountry
                                lastfieldname = "businessaddresscountry"
                                contactRows(i3, 18) = ContactItem.MobileTelephoneNumber
                                lastfieldname = "mobiletelephonenumber"
                                contactRows(i3, 19) = ContactItem.HomeTelephoneNumber
                                lastfieldname = "hometelephonenumber"
                                contactRows(i3, 20) = ContactItem.Home2TelephoneNumber
                                lastfieldname = "home2telephonenumber"
                                contactRows(i3, 21) = ContactItem.BusinessTelephoneNumber
                                lastfieldname = "businesstelephonenumber"
                                contactRows(i3, 22) = ContactItem.Business2TelephoneNumber
                                lastfieldname = "Business2Telephonenumber"
                                contactRows(i3, 23) = ContactItem.BusinessFaxNumber
                                lastfieldname = "BusinessFaxNumber"
                                contactRows(i3, 24) = ContactItem.HomeFaxNumber
                                lastfieldname = "homefaxnumber"
                                ' The web page column is set explicitly in both cases. An empty
                                ' WebPage therefore writes "" instead of leaving an earlier value
                                ' in column 25.
                                If ContactItem.WebPage <> "" Then
                                    lastfieldname = "webpage1 start"
                                    contactRows(i3, 25) = ContactItem.WebPage
                                    lastfieldname = "webpage1"
                                Else
                                    lastfieldname = "webpage2 start"
                                    contactRows(i3, 25) = ""
                                    lastfieldname = "webpage2"
                                End If
                                contactRows(i3, 26) = ContactItem.Title
                                lastfieldname = "title"
                                contactRows(i3, 30) = ContactItem.Suffix
                                lastfieldname = "suffix"
                                contactRows(i3, 31) = ContactItem.JobTitle
                                lastfieldname = "jobtitle"
                                contactRows(i3, 32) = ContactItem.CompanyName
                                lastfieldname = "companyname"
                                contactRows(i3, 33) = ContactItem.Body
                                lastfieldname = "body"
                                contactRows(i3, 34) = ContactItem.Categories
                                lastfieldname = "categories"
                                contactRows(i3, 36) = ContactItem.FileAs
                                lastfieldname = "fileas"
                                ' cnt moves forward only after every column of this row was
                                ' assigned. If a later contact fails partway, its row i3 is partly
                                ' filled and lies past cnt until another contact completes.
                                cnt = i3
                                If Not (ContactItem Is Nothing) Then
                                    ' The COM reference is released only on this success path. A
                                    ' contact that throws midway keeps its reference until the
                                    ' runtime collects it.
                                    Marshal.ReleaseComObject(ContactItem)
                                End If
                            End If
                        Catch exx As COMException
                            ' Catches only COMException. Any other exception thrown inside the Try
                            ' goes to the silent Catch ex As Exception and is not logged.
                            WriteErrorLog("Error Fetching Contact : " + exx.Message)
                            If Not ContactItem Is Nothing Then
                                ' The log tries FullName, then Email1Address, then CompanyName and
                                ' uses the first that is not Nothing. The property reads in these
                                ' conditions are outside the inner Try blocks. An exception from
                                ' them is not handled by the sibling Catch clauses and goes to the
                                ' surrounding Try instead.
                                If Not ContactItem.FullName Is Nothing Then
                                    Try
                                        WriteErrorLog("Contact Name : " + ContactItem.FullName)
                                    Catch exsu As SystemException
                                    End Try
                                ElseIf Not ContactItem.Email1Address Is Nothing Then
                                    Try
                                        WriteErrorLog("Email Address : " + ContactItem.Email1Address)
                                    Catch exxx As SystemException
                                    End Try
                                ElseIf Not ContactItem.CompanyName Is Nothing Then
                                    Try
                                        WriteErrorLog("Company name : " + ContactItem.CompanyName)
                                    Catch exxx As SystemException
                                    End Try
                                End If
                            End If
                            ' Logged once per failing contact, whichever identifying property was
                            ' found.
                            WriteErrorLog("Last Field Name : " + lastfieldname)
                        Catch ex As Exception
                        End Try
                    End If
                Catch excom As COMException
                    ' Handles COMExceptions from the type test, the item fetch, the progress
                    ' update, or the error-logging block above. The loop then continues with the
                    ' next item.
                    WriteErrorLog("Error1 Fetching Contact : " + excom.Message)
                End Try
            Next
        Else
            ' This branch resets i3 explicitly. It keeps counting across folders, so a first
            ' folder with 3 contacts fills rows 1-3 and the second folder starts at row 4.
            i3 = 0
            ClearContactRows()
            cnt = 0
            ' Starts at index 1, so ComboBox2 item 0 is never scanned. Each remaining item must
            ' contain a comma, or folderIds(1) is out of range.
            For p = 1 To ComboBox2.Items.Count - 1
                folderIds = ComboBox2.Items(p).ToString.Split(",")
                ' Folder lookup errors are outside every Try in this method, so one bad entry
                ' stops the whole scan.
                MyFolder = myNameSpace.GetFolderFromID(folderIds(0), folderIds(1))
                For ContKtr = 1 To MyFolder.Items.Count
                    Try
                        If TypeOf MyFolder.Items(ContKtr) Is Outlook.ContactItem Then
                            ContactItem = TryCast(MyFolder.Items(ContKtr), Outlook.ContactItem)

                            ' In this branch the label is updated before the Nothing check, which
                            ' is the reverse of the single-folder branch.
                            Label4.Text = "Fetching Outlook Contact " + ContKtr.ToString + "/" + MyFolder.Items.Count.ToString
                            RefreshProgress()
                            Try
                                If Not ContactItem Is Nothing Then
                                    ' Rows are shared with the single-folder layout, so both
                                    ' branches keep column positions and the parallel-array rows
                                    ' identical.
                                    i3 = i3 + 1
                                    lastfieldname = "start"
                                    contactRows(i3, 0) = ContactItem.FullName
                                    lastfieldname = "fullname"
                                    contactRows(i3, 27) = ContactItem.FirstName
                                    lastfieldname = "firstname"
                                    contactRows(i3, 28) = ContactItem.MiddleName
                                    lastfieldname = "MiddleName"
                                    contactRows(i3, 29) = ContactItem.LastName
                                    lastfieldname = "LastName"
                                    outlookEntryIds(i3) = ContactItem.EntryID
                                    lastfieldname = "contact fd7"
                                    outlookFirstNames(i3) = ContactItem.FirstName
                                    lastfieldname = "nm Firstname"
                                    outlookMiddleNames(i3) = ContactItem.MiddleName
                                    lastfieldname = "nm middlename"
                                    outlookLastNames(i3) = ContactItem.LastName
                                    lastfieldname = "nm lastname"

                                    contactRows(i3, 1) = ContactItem.Email1Address
                                    lastfieldname = "email1address"
                                    contactRows(i3, 2) = ContactItem.Email2Address
                                    lastfieldname = "email2address"
                                    contactRows(i3, 3) = ContactItem.Email3Address
                                    lastfieldname = "email3address"
                                    contactRows(i3, 4) = ContactItem.HomeAddress
                                    lastfieldname = "homeaddress"
                                    contactRows(i3, 5) = ContactItem.HomeAddressStreet
                                    lastfieldname = "homeaddressst"
                                    contactRows(i3, 6) = ContactItem.HomeAddressCity
                                    lastfieldname = "homeaddresscity"
                                    contactRows(i3, 7) = ContactItem.HomeAddressPostalCode
                                    lastfieldname = "homeaddresspostalcode"
                                    contactRows(i3, 8) = ContactItem.HomeAddressPostOfficeBox
                                    lastfieldname = "homeaddresspostofficebox"
                                    contactRows(i3, 9) = ContactItem.HomeAddressState
                                    lastfieldname = "homeaddressstate"
                                    contactRows(i3, 10) = ContactItem.HomeAddressCountry
                                    lastfieldname = "homeaddresscountry"
                                    contactRows(i3, 11) = ContactItem.BusinessAddress
                                    lastfieldname = "BusinessAddress"
                                    contactRows(i3, 12) = ContactItem.BusinessAddressStreet
                                    lastfieldname = "BusinessAddressst"
                                    contactRows(i3, 13) = ContactItem.BusinessAddressCity
                                    lastfieldname = "BusinessaddressCity"
                                    contactRows(i3, 14) = ContactItem.BusinessAddressPostalCode
                                    lastfieldname = "businessAddressPostalCode"
                                    contactRows(i3, 15) = ContactItem.BusinessAddressPostOfficeBox
                                    lastfieldname = "BusinessAddressPostofficebox"
                                    contactRows(i3, 16) = ContactItem.BusinessAddressState
                                    lastfieldname = "Businessaddressstate"
                                    contactRows(i3, 17) = ContactItem.BusinessAddressCountry
                                    lastfieldname = "businessaddresscountry"
                                    contactRows(i3, 18) = ContactItem.MobileTelephoneNumber
                                    lastfieldname = "mobiletelephonenumber"
                                    contactRows(i3, 19) = ContactItem.HomeTelephoneNumber
                                    lastfieldname = "hometelephonenumber"
                                    contactRows(i3, 20) = ContactItem.Home2TelephoneNumber
                                    lastfieldname = "home2telephonenumber"
                                    contactRows(i3, 21) = ContactItem.BusinessTelephoneNumber
                                    lastfieldname = "businesstelephonenumber"
                                    contactRows(i3, 22) = ContactItem.Business2TelephoneNumber
                                    lastfieldname = "Business2Telephonenumber"
                                    contactRows(i3, 23) = ContactItem.BusinessFaxNumber
                                    lastfieldname = "BusinessFaxNumber"
                                    contactRows(i3, 24) = ContactItem.HomeFaxNumber
                                    lastfieldname = "homefaxnumber"
                                    If ContactItem.WebPage <> "" Then
                                        lastfieldname = "webpage1 start"
                                        contactRows(i3, 25) = ContactItem.WebPage
                                        lastfieldname = "webpage1"
                                    Else
                                        lastfieldname = "webpage2 start"
                                        contactRows(i3, 25) = ""
                                        lastfieldname = "webpage2"
                                    End If
                                    contactRows(i3, 26) = ContactItem.Title
                                    lastfieldname = "title"
                                    contactRows(i3, 30) = ContactItem.Suffix
                                    lastfieldname = "suffix"
                                    contactRows(i3, 31) = ContactItem.JobTitle
                                    lastfieldname = "jobtitle"
                                    contactRows(i3, 32) = ContactItem.CompanyName
                                    lastfieldname = "companyname"
                                    contactRows(i3, 33) = ContactItem.Body
                                    lastfieldname = "body"
                                    contactRows(i3, 34) = ContactItem.Categories
                                    lastfieldname = "categories"
                                    contactRows(i3, 36) = ContactItem.FileAs
                                    lastfieldname = "fileas"
                                    ' Set after the last field, as in the other branch. A contact
                                    ' that fails partway leaves cnt at the previous complete row.
                                    cnt = i3
                                    If Not (ContactItem Is Nothing) Then
                                        Marshal.ReleaseComObject(ContactItem)
                                    End If
                                End If
                            Catch exx As COMException
                                ' Uses the same fallback logging as the single-folder branch. The
                                ' lastfieldname values for the name fields are spelled differently
                                ' here, so log text tells which branch ran.
                                WriteErrorLog("Error Fetching Contact : " + exx.Message)
                                If Not ContactItem Is Nothing Then
                                    If Not ContactItem.FullName Is Nothing Then
                                        Try
                                            WriteErrorLog("Contact Name : " + ContactItem.FullName)
                                        Catch exsu As SystemException
                                        End Try
                                    ElseIf Not ContactItem.Email1Address Is Nothing Then
                                        Try
                                            WriteErrorLog("Email Address : " + ContactItem.Email1Address)
                                        Catch exxx As SystemException
                                        End Try
                                    ElseIf Not ContactItem.CompanyName Is Nothing Then
                                        Try
                                            WriteErrorLog("Company name : " + ContactItem.CompanyName)
                                        Catch exxx As SystemException
                                        End Try
                                    End If
                                End If
                                WriteErrorLog("Last Field Name : " + lastfieldname)
                            Catch ex As Exception
                            End Try
                        End If
                    Catch exnull As NullReferenceException
                    Catch excom As COMException
                        ' VB tests Catch clauses in order. A NullReferenceException is swallowed
                        ' first, COMException is logged with the "Error2" prefix, and any other
                        ' SystemException is dropped silently. Each case continues with the next
                        ' item.
                        WriteErrorLog("Error2 Fetching Contact : " + excom.Message)
                    Catch exsys As SystemException
                    End Try
                Next
            Next
        End If
        ' The function has no As clause, so it returns Object. The result carries no count; cnt
        ' holds that.
        Return 1
    End Function
End Class
