' Keeps the form's sync settings in an XML file under the per-user application data folder, runs a
' text countdown that starts a scheduled sync, manages a Startup-folder shortcut, and looks up
' loaded Outlook contacts by name. SaveSchedinfo writes the controls' state as child elements in a
' fixed order, and LoadSchedinfo reads them back by position, so the two must change together.
' Once the schedule checkbox is on and the settings are loaded, Timer1_Tick steps Label11 down
' through ChangeTime. When the label reads 00:00, it selects the saved folder, calls Sync and
' reloads the settings to restart the countdown. ComboBox1 holds folder names and ComboBox2 the
' matching EntryID,StoreID strings added by Button4_Click, so their indexes must line up. The
' Button7 caption records whether the startup shortcut exists, and Create_ShortCut,
' Remove_shortcut and CheckStartupShortcut keep it in step with the file.
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices.Marshal
Imports System.Threading
Imports System.IO
imports system
Imports System.Windows.Forms
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.Net.WebProxy
Imports System.Net.WebRequest
Imports System.Net.Dns
Imports System.Net.Mail
Imports System.Net.Mime
Imports System.Xml
Imports System.Data.OleDb
Imports Google.GData.Client
Imports Google.GData.Contacts
Imports Google.GData.Extensions
Imports WindowsApplication1.Form1
Imports Microsoft.Win32




Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' savedClientId and savedClientSecret hold the Clientid and ClientSecret values that
    ''' LoadSchedinfo reads from children 18 and 17 of the settings file, and they are copied into
    ''' TextBox13 and TextBox14.
    ''' </summary>
    Dim savedClientId As String
    Dim savedClientSecret As String
    ''' <summary>
    ''' scheduledSync is set to 1 by Timer1_Tick just before a timed Sync call and back to 0 after
    ''' it; the early Exit Sub paths in Timer1_Tick leave it at 1.
    ''' </summary>
    Dim scheduledSync As Integer
    ''' <summary>
    ''' savedGroup and savedCategory come from the Gog and Ouc elements, which SaveSchedinfo fills
    ''' from the selected items of ComboBox4 and ComboBox3, or leaves empty.
    ''' </summary>
    Dim savedGroup As String
    Dim savedCategory As String
    ''' <summary>
    ''' savedSyncType is either ContactsToGmail or GmailToContacts when written by SaveSchedinfo;
    ''' LoadSchedinfo and Timer1_Tick use it to check RadioButton1 or RadioButton2.
    ''' </summary>
    Dim savedSyncType As String

    ''' <summary>
    ''' TextBox3 holds the schedule interval that becomes the hour part of the Label11 countdown,
    ''' Label12 shows the schedule summary, and the Button7 caption is the only record of whether
    ''' the startup shortcut exists.
    ''' </summary>
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' ComboBox6 lists the Foldersid1 values item for item beside the names in ComboBox5; TextBox13
    ''' and TextBox14 hold the client id and client secret written to the settings file.
    ''' </summary>
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Looks up a loaded Outlook contact by name. outlookFirstNames, outlookMiddleNames and
    ''' outlookLastNames hold first, middle and last names, and outlookEntryIds holds the EntryID
    ''' for the same index, so all four arrays must stay the same length and order. A name part
    ''' passed as Nothing only matches an entry whose part is also Nothing. Returns Nothing when no
    ''' entry matches.
    ''' </summary>
    Public Function FindOutlookContact(ByVal first As String, ByVal middle As String, ByVal last As String, ByVal ns As Outlook.NameSpace) As Outlook.ContactItem

        Dim ev As Boolean
        Dim hasFirst As Boolean
        Dim hasMiddle As Boolean
        Dim hasLast As Boolean
        Dim searchStart As Integer
        Dim hit As Integer
        Dim res As Outlook.ContactItem


        ' Each has flag records whether that name part was given. The first given part, in the
        ' order first, middle, last, picks which array IndexOf searches, and the other parts are
        ' checked at the hit index.
        searchStart = 0
        hasFirst = Not first Is Nothing
        hasMiddle = Not middle Is Nothing
        hasLast = Not last Is Nothing
        searchStart = 0
        ev = False



        ' Every rejected candidate sets searchStart to hit + 1, so the search start only moves
        ' forward and the loop ends once IndexOf returns -1.
        While True
            If hasFirst = True Then
                ' IndexOf returns the next index at or after searchStart whose first name equals
                ' first. For example, with first Ann, middle Nothing and last Lee, a hit at index
                ' 3 whose middle name is B fails the Nothing test and restarts at 4. A later hit
                ' at 7 with no middle name and last name Lee returns the contact for
                ' outlookEntryIds(7).
                hit = Array.IndexOf(outlookFirstNames, first, searchStart)
                If hit > -1 Then
                    If hasMiddle = True Then
                        If outlookMiddleNames(hit) = middle Then
                            If hasLast = True Then
                                If outlookLastNames(hit) = last Then
                                    ev = True
                                    ' Only the matched index's EntryID is resolved through the
                                    ' namespace; GetItemFromID returns an Object, which is
                                    ' converted to ContactItem on assignment.
                                    res = ns.GetItemFromID(outlookEntryIds(hit))
                                    Exit While
                                Else
                                    searchStart = hit + 1
                                    Continue While
                                End If
                            Else
                                If outlookLastNames(hit) Is Nothing Then
                                    ev = True
                                    res = ns.GetItemFromID(outlookEntryIds(hit))
                                    Exit While
                                Else
                                    searchStart = hit + 1
                                    Continue While
                                End If
                            End If
                        Else
                            searchStart = hit + 1
                            Continue While
                        End If
                    Else
                        If outlookMiddleNames(hit) Is Nothing Then
                            If hasLast = True Then
                                If outlookLastNames(hit) = last Then
                                    ev = True
                                    res = ns.GetItemFromID(outlookEntryIds(hit))
                                    Exit While
                                Else
                                    searchStart = hit + 1
                                    Continue While
                                End If
                            Else
                                If outlookLastNames(hit) Is Nothing Then
                                    ev = True
                                    res = ns.GetItemFromID(outlookEntryIds(hit))
                                    Exit While
                                Else
                                    searchStart = hit + 1
                                    Continue While
                                End If

                            End If
                        Else
                            searchStart = hit + 1
                            Continue While

                        End If
                    End If
                Else
                    ' No later entry has this first name, so the loop ends and res stays Nothing.
                    ev = False
                    Exit While

                End If
            ElseIf hasMiddle = True Then
                ' With no first name given, the middle name drives the search, and a candidate
                ' counts only if its own first name is also Nothing.
                hit = Array.IndexOf(outlookMiddleNames, middle, searchStart)
                If hit > -1 Then
                    If outlookFirstNames(hit) Is Nothing Then
                        If hasLast = True Then
                            If outlookLastNames(hit) = last Then
                                ev = True
                                res = ns.GetItemFromID(outlookEntryIds(hit))
                                Exit While
                            Else
                                searchStart = hit + 1
                                Continue While
                            End If
                        Else
                            If outlookLastNames(hit) Is Nothing Then
                                ev = True
                                res = ns.GetItemFromID(outlookEntryIds(hit))
                                Exit While
                            Else
                                searchStart = hit + 1
                                Continue While
                            End If
                        End If
                        Exit While
                    Else
                        searchStart = hit + 1
                        Continue While
                    End If
                Else
                    ev = False

                    Exit While
                End If
            Else
                ' This branch runs only when first and middle are both Nothing. If last is Nothing
                ' too, IndexOf finds the first entry with no last name, hasLast is False, and the
                ' loop exits with res still Nothing.
                hit = Array.IndexOf(outlookLastNames, last, searchStart)
                If hit > -1 Then
                    ' A last-name-only search accepts an entry only when both its first and middle
                    ' names are Nothing, so Lee alone does not find an entry named Ann Lee.
                    If (outlookFirstNames(hit) Is Nothing) And (outlookMiddleNames(hit) Is Nothing) Then
                        If hasLast = True Then
                            If outlookLastNames(hit) = last Then
                                ev = True
                                res = ns.GetItemFromID(outlookEntryIds(hit))
                            Else
                                searchStart = hit + 1
                                Continue While
                            End If
                        End If
                        Exit While
                    Else
                        searchStart = hit + 1
                        Continue While
                    End If
                Else
                    ev = False
                    Exit While
                End If
            End If
        End While

        ' res is Nothing whenever the loop ends through an IndexOf miss.
        Return res
    End Function

    ''' <summary>
    ''' Saving and then loading again refreshes the controls, Label12 and the countdown from what
    ''' was just written.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveSchedinfo()
        MessageBox.Show("Settings Saved")
        LoadSchedinfo()
    End Sub
    Public Sub SaveSchedinfo()

        ' When the All Contacts entry is refused, nothing is written, and any earlier settings
        ' file stays as it was.
        If ComboBox1.Text = "All Contacts" Then
            MessageBox.Show("Cant Save Settings.All Contacts folder is not allowed for saving.Choose another folder and try!", "Choose Another Folder and try", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Else
            Dim foldr As String
            Dim foldr2 As String
            Dim fold1 As String
            Dim fold2 As String

            Dim xmlobj As New XmlDocument
            Dim xmlnode1 As XmlNode
            Dim xmlel, xmlel2, xmlel3, xmlel4, xmlel5, xmlel6, xmlel7, xmlel8, xmlel9, xmlel10, xmlel11, xmlel12, xmlel13, xmlel14, xmlel15, xmlel16, xmlel17, xmlel18, xmlel19, xmlelfr As XmlElement
            Dim xmltxt, xmltx, xmltxt2, xmltx2, xmltxt3, xmltxt4, xmltxt5, xmltxt56, xmltxt6, xmltx6, xmltxt7, xmltxtcliid, xmltxtclisecrt, xmltxtgfrs, xmltxtgfrs2 As XmlText
            ' The XML declaration goes in first; the Schedinfo root is filled with its children
            ' and appended to the document only at the end of the method.
            xmlnode1 = xmlobj.CreateNode(XmlNodeType.XmlDeclaration, "", "")
            xmlobj.AppendChild(xmlnode1)

            xmlelfr = xmlobj.CreateElement("", "Schedinfo", "")

            xmlel2 = xmlobj.CreateElement("", "EnableSchedule", "")

            xmlel = xmlobj.CreateElement("", "Interval", "")
            xmlel3 = xmlobj.CreateElement("", "SyncType", "")
            xmlel4 = xmlobj.CreateElement("", "OutlookFolder", "")
            xmlel5 = xmlobj.CreateElement("", "OutlookFolderid", "")

            ' Boolean.ToString writes True or False, which LoadSchedinfo compares against the
            ' literal True.
            xmltxt2 = xmlobj.CreateTextNode(CheckBox1.Checked.ToString)
            xmltx2 = xmlobj.CreateTextNode(TextBox3.Text)

            xmlel6 = xmlobj.CreateElement("", "EnableBaloonTip", "")
            Dim xmltxt9 As XmlText
            xmltxt9 = xmlobj.CreateTextNode(CheckBox3.Checked.ToString)
            xmlel7 = xmlobj.CreateElement("", "OutlookCateg", "")
            xmlel8 = xmlobj.CreateElement("", "GoogleGrps", "")

            xmlel9 = xmlobj.CreateElement("", "Filas", "")
            xmlel10 = xmlobj.CreateElement("", "Gog", "")
            xmlel11 = xmlobj.CreateElement("", "Ouc", "")
            Dim xmltxt10 As XmlText
            Dim xmltxt11 As XmlText
            Dim xmltxt12 As XmlText
            xmltxt10 = xmlobj.CreateTextNode(CheckBox5.Checked.ToString)
            xmltxt11 = xmlobj.CreateTextNode(CheckBox2.Checked.ToString)
            xmltxt12 = xmlobj.CreateTextNode(CheckBox4.Checked.ToString)
            xmlel12 = xmlobj.CreateElement("", "Clientid", "")
            xmlel13 = xmlobj.CreateElement("", "ClientSecret", "")
            xmltxtcliid = xmlobj.CreateTextNode(TextBox13.Text)
            xmltxtclisecrt = xmlobj.CreateTextNode(TextBox14.Text)
            ' The Gog and Ouc elements get the selected group and category text, or an empty text
            ' node when the combo box shows nothing.
            If (Not ComboBox4.Text Is Nothing) And ComboBox4.Text <> "" Then
                xmltxtgfrs = xmlobj.CreateTextNode(ComboBox4.SelectedItem.ToString)
            Else
                xmltxtgfrs = xmlobj.CreateTextNode("")
            End If

            If (Not ComboBox3.Text Is Nothing) And ComboBox3.Text <> "" Then
                xmltxtgfrs2 = xmlobj.CreateTextNode(ComboBox3.SelectedItem.ToString)
            Else
                xmltxtgfrs2 = xmlobj.CreateTextNode("")
            End If

            ' The sync direction is saved as one of two fixed words that LoadSchedinfo and
            ' Timer1_Tick compare exactly.
            If RadioButton1.Checked = True Then
                xmltxt3 = xmlobj.CreateTextNode("ContactsToGmail")
            ElseIf RadioButton2.Checked = True Then
                xmltxt3 = xmlobj.CreateTextNode("GmailToContacts")

            End If

            ' OutlookFolder and OutlookFolderid hold the current texts of ComboBox1 and ComboBox2;
            ' LoadSchedinfo later reselects the folder by looking up this name among the reloaded
            ' items.
            xmltxt4 = xmlobj.CreateTextNode(ComboBox1.Text)
            xmltxt5 = xmlobj.CreateTextNode(ComboBox2.Text)

            xmlel15 = xmlobj.CreateElement("", "OutlookFolder2", "")
            xmlel16 = xmlobj.CreateElement("", "OutlookFolderid2", "")
            xmltxt56 = xmlobj.CreateTextNode(ComboBox5.Text)
            xmltxt7 = xmlobj.CreateTextNode(ComboBox6.Text)


            xmlel17 = xmlobj.CreateElement("", "outlookFlders", "")
            xmlel18 = xmlobj.CreateElement("", "Foldersid", "")

            foldr = ""
            ' Each list is joined with <br/> between items, and LoadSchedinfo splits on the same
            ' marker. For example, items Contacts in Mailbox and Work give Contacts in
            ' Mailbox<br/>Work, and an empty list gives an empty string. The text node escapes the
            ' angle brackets on save, and InnerText restores them on load.
            For i As Integer = 0 To ComboBox1.Items.Count - 1
                If foldr <> "" Then
                    foldr = foldr & "<br/>" & ComboBox1.Items(i).ToString
                Else
                    foldr = ComboBox1.Items(i).ToString
                End If
            Next

            ' ComboBox1 holds display names and ComboBox2 the matching EntryID,StoreID strings, so
            ' the two joined lists keep the same item order.
            xmltxt = xmlobj.CreateTextNode(foldr)

            foldr2 = ""
            For i As Integer = 0 To ComboBox2.Items.Count - 1
                If foldr2 <> "" Then
                    foldr2 = foldr2 & "<br/>" & ComboBox2.Items(i).ToString
                Else
                    foldr2 = ComboBox2.Items(i).ToString
                End If
            Next

            xmltx = xmlobj.CreateTextNode(foldr2)

            xmlel19 = xmlobj.CreateElement("", "outlookFlders1", "")
            xmlel14 = xmlobj.CreateElement("", "Foldersid1", "")

            fold1 = ""
            For i As Integer = 0 To ComboBox5.Items.Count - 1
                If fold1 <> "" Then
                    fold1 = fold1 & "<br/>" & ComboBox5.Items(i).ToString
                Else
                    fold1 = ComboBox5.Items(i).ToString
                End If
            Next

            xmltxt6 = xmlobj.CreateTextNode(fold1)

            fold2 = ""
            For i As Integer = 0 To ComboBox6.Items.Count - 1
                If fold2 <> "" Then
                    fold2 = fold2 & "<br/>" & ComboBox6.Items(i).ToString
                Else
                    fold2 = ComboBox6.Items(i).ToString
                End If
            Next

            xmltx6 = xmlobj.CreateTextNode(fold2)

            ' The append order is the file's schema, because LoadSchedinfo reads children by
            ' index: 0 EnableSchedule, 1 Interval, 2 SyncType, 3 and 4 the folder and its id, 5
            ' EnableBaloonTip, 6 to 8 the three checkboxes, 9 Gog, 10 Ouc, 11 and 12 the second
            ' folder, 13 to 16 the joined lists, 17 ClientSecret and 18 Clientid. Inserting or
            ' moving an element shifts every later index.
            xmlelfr.AppendChild(xmlel2)
            xmlel2.AppendChild(xmltxt2)


            xmlelfr.AppendChild(xmlel)
            xmlel.AppendChild(xmltx2)
            xmlel3.AppendChild(xmltxt3)

            xmlelfr.AppendChild(xmlel3)
            xmlelfr.AppendChild(xmlel4)
            xmlel4.AppendChild(xmltxt4)

            xmlelfr.AppendChild(xmlel5)
            xmlel5.AppendChild(xmltxt5)

            xmlelfr.AppendChild(xmlel6)
            xmlel6.AppendChild(xmltxt9)

            xmlelfr.AppendChild(xmlel7)
            xmlel7.AppendChild(xmltxt10)

            xmlelfr.AppendChild(xmlel8)
            xmlel8.AppendChild(xmltxt11)

            xmlelfr.AppendChild(xmlel9)
            xmlel9.AppendChild(xmltxt12)

            xmlelfr.AppendChild(xmlel10)
            xmlel10.AppendChild(xmltxtgfrs)

            xmlelfr.AppendChild(xmlel11)
            xmlel11.AppendChild(xmltxtgfrs2)


            ''''outlook folders2
            xmlelfr.AppendChild(xmlel15)
            xmlel15.AppendChild(xmltxt56)

            xmlelfr.AppendChild(xmlel16)

            xmlel16.AppendChild(xmltxt7)
            '''////////////outlook folders2

            xmlelfr.AppendChild(xmlel17)
            xmlel17.AppendChild(xmltxt)

            xmlelfr.AppendChild(xmlel18)
            xmlel18.AppendChild(xmltx)

            xmlelfr.AppendChild(xmlel19)
            xmlel19.AppendChild(xmltxt6)

            xmlelfr.AppendChild(xmlel14)
            xmlel14.AppendChild(xmltx6)

            xmlelfr.AppendChild(xmlel13)
            xmlel13.AppendChild(xmltxtclisecrt)

            xmlelfr.AppendChild(xmlel12)
            xmlel12.AppendChild(xmltxtcliid)


            xmlobj.AppendChild(xmlelfr)

            ' The file is replaced on every save, and it is the same path that LoadSchedinfo
            ' checks.
            xmlobj.Save(Application.UserAppDataPath & "\\SchedInfo.xml")

        End If
    End Sub
    Public Sub LoadSchedinfo()
        ' Only NullReferenceException is caught. XmlNodeList returns Nothing for an index past the
        ' last child, so a file with fewer than 19 children stops loading at the first missing
        ' one, and the controls already set keep their new values. A malformed file raises from
        ' Load and leaves this method.
        Try
            If System.IO.File.Exists(Application.UserAppDataPath & "\\SchedInfo.xml") Then
                Dim folderNames() As String
                Dim folderIds() As String

                Dim enableSchedule As String
                Dim xmlobj As New XmlDocument()
                Dim xmlnodinflst As XmlNodeList
                Dim interval As String
                Dim googleGrps As String
                Dim filas As String
                Dim outlookCateg As String
                Dim folderNamesText As String
                Dim folderIdsText As String
                xmlobj.Load(Application.UserAppDataPath & "\\SchedInfo.xml")
                xmlnodinflst = xmlobj.GetElementsByTagName("Schedinfo")

                ' Child 0 is EnableSchedule, the on/off flag, and child 1 is Interval.
                enableSchedule = xmlnodinflst(0).ChildNodes(0).InnerText
                interval = xmlnodinflst(0).ChildNodes(1).InnerText
                ' savedFolder, savedFolderId and their second-list counterparts are set here and
                ' used after the If to reselect combo box entries.
                savedSyncType = xmlnodinflst(0).ChildNodes(2).InnerText
                savedFolder = xmlnodinflst(0).ChildNodes(3).InnerText
                savedFolderId = xmlnodinflst(0).ChildNodes(4).InnerText

                savedFolder2 = xmlnodinflst(0).ChildNodes(11).InnerText
                savedFolderId2 = xmlnodinflst(0).ChildNodes(12).InnerText

                Dim scheduleText As String
                scheduleText = ""

                If savedSyncType = "ContactsToGmail" Then
                    RadioButton1.Checked = True
                ElseIf savedSyncType = "GmailToContacts" Then
                    RadioButton2.Checked = True

                End If

                ' With the schedule on, Label12 shows the direction and the folder: for example,
                ' Synchronize Outlook Contacts to Gmail, a carriage return, then Contacts in
                ' Mailbox.
                If enableSchedule = "True" Then
                    CheckBox1.Checked = True
                    If savedSyncType = "ContactsToGmail" Then

                        scheduleText = "Synchronize Outlook Contacts to Gmail" & vbCr
                        RadioButton1.Checked = True
                    ElseIf savedSyncType = "GmailToContacts" Then

                        scheduleText = "Synchronize Gmail Contacts to Outlook" & vbCr

                        RadioButton2.Checked = True

                    End If
                    scheduleText = scheduleText & savedFolder
                    Label12.Text = scheduleText
                Else
                    CheckBox1.Checked = False
                    Label12.Text = ""
                End If
                ' Child 5 is EnableBaloonTip, saved from CheckBox3.
                filas = xmlnodinflst(0).ChildNodes(5).InnerText


                If filas = "True" Then

                    CheckBox3.Checked = True
                Else
                    CheckBox3.Checked = False
                End If
                If CheckBox1.Checked Then
                    TextBox3.Enabled = True
                Else
                    TextBox3.Enabled = False
                End If
                TextBox3.Text = interval


                ' The countdown starts as the interval followed by :00, so an interval of 2 gives
                ' 2:00, which ChangeTime turns into 01:59 on the next tick.
                If CheckBox1.Checked Then
                    Timer1.Enabled = True
                    Label11.Text = interval & ":00"
                Else
                    Timer1.Enabled = False
                    Label11.Text = ""
                End If

                ' Children 13 and 14 refill ComboBox1 and ComboBox2 from the joined lists.
                folderNamesText = xmlnodinflst(0).ChildNodes(13).InnerText

                ' Split with limit -1 returns every piece, and CompareMethod.Text matches the
                ' separator without regard to case. An empty string splits into one empty piece,
                ' so an empty saved list comes back as one blank item.
                folderNames = Split(folderNamesText, "<br/>", -1, CompareMethod.Text)

                folderIdsText = xmlnodinflst(0).ChildNodes(14).InnerText
                folderIds = Split(folderIdsText, "<br/>", -1, CompareMethod.Text)
                Dim folderName As String
                Dim folderId As String
                ' Clearing first keeps a reload from adding the same folders twice.
                ComboBox1.Items.Clear()

                For Each folderName In folderNames
                    ComboBox1.Items.Add(folderName)

                Next
                ComboBox2.Items.Clear()
                For Each folderId In folderIds

                    ComboBox2.Items.Add(folderId)
                Next


                Dim folderNamesText2 As String
                Dim folderIdsText2 As String
                ' Children 15 and 16 refill ComboBox5 and ComboBox6 the same way.
                folderNamesText2 = xmlnodinflst(0).ChildNodes(15).InnerText
                folderIdsText2 = xmlnodinflst(0).ChildNodes(16).InnerText
                folderNames = Split(folderNamesText2, "<br/>", -1, CompareMethod.Text)
                folderIds = Split(folderIdsText2, "<br/>", -1, CompareMethod.Text)

                Dim folderName2 As String
                Dim folderId2 As String
                ComboBox5.Items.Clear()


                For Each folderName2 In folderNames
                    ComboBox5.Items.Add(folderName2)

                Next
                ComboBox6.Items.Clear()
                For Each folderId2 In folderIds

                    ComboBox6.Items.Add(folderId2)
                Next

                savedClientSecret = xmlnodinflst(0).ChildNodes(17).InnerText
                savedClientId = xmlnodinflst(0).ChildNodes(18).InnerText
                TextBox13.Text = savedClientId
                TextBox14.Text = savedClientSecret


                ' Children 6 to 8 restore CheckBox5, CheckBox2 and CheckBox4; filas is reused here
                ' for child 8.
                outlookCateg = xmlnodinflst(0).ChildNodes(6).InnerText
                googleGrps = xmlnodinflst(0).ChildNodes(7).InnerText
                filas = xmlnodinflst(0).ChildNodes(8).InnerText

                savedGroup = xmlnodinflst(0).ChildNodes(9).InnerText
                savedCategory = xmlnodinflst(0).ChildNodes(10).InnerText


                If outlookCateg = "True" Then

                    CheckBox5.Checked = True
                Else
                    CheckBox5.Checked = False
                End If
                If googleGrps = "True" Then

                    CheckBox2.Checked = True
                Else
                    CheckBox2.Checked = False


                End If
                If filas = "True" Then

                    CheckBox4.Checked = True
                Else
                    CheckBox4.Checked = False


                End If
            Else
                ' With no settings file, only the interval box is disabled, and the other controls
                ' keep their current values.
                TextBox3.Enabled = False


            End If
            ' savedFolder and savedFolderId are set only after a file has loaded. IndexOf returns -1
            ' for a name no longer in the list, and that clears the selection.
            If savedFolder Is Nothing = False And savedFolderId Is Nothing = False Then

                ComboBox1.SelectedIndex = ComboBox1.Items.IndexOf(savedFolder)
            End If
            If savedFolder2 Is Nothing = False And savedFolderId2 Is Nothing = False Then

                ComboBox5.SelectedIndex = ComboBox5.Items.IndexOf(savedFolder2)
            End If

        Catch ex As NullReferenceException


        End Try
    End Sub

    Public Sub WriteErrorLog(ByVal Err As String)
        ' The writer opens Errors.Log in append mode, creating it when absent. Each call adds one
        ' line of the current time, two spaces and the message, and Button2_Click opens the same
        ' file.
        Dim sw As StreamWriter = New StreamWriter(Application.UserAppDataPath & "\\Errors.Log", True)
        sw.WriteLine(Now.ToString & "  " & Err)
        sw.Close()


    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' Label11 carries the countdown as text. Any value other than 00:00 and the empty string
        ' is stepped back a minute by ChangeTime; an empty label means no schedule, and the tick
        ' does nothing.
        If (Label11.Text <> "00:00") Then
            ' While the label reads Scheduled Synchronizing ..., splitting on the colon yields one
            ' piece, so ChangeTime throws and this Catch swallows it. The countdown then pauses
            ' until LoadSchedinfo writes interval:00 again.
            Try
                If (Label11.Text <> "") Then
                    ChangeTime()
                End If
            Catch ex As Exception


            End Try


        Else
            ' At 00:00 the label switches to the running text, so later ticks see a label other
            ' than 00:00 and do not start another run.
            Label11.Text = "Scheduled Synchronizing ..."

            If savedSyncType = "ContactsToGmail" Then
                RadioButton1.Checked = True
            ElseIf savedSyncType = "GmailToContacts" Then
                RadioButton2.Checked = True

            End If
            ' If no folders are loaded yet, GetAllOutlookContactFolders is asked for them before
            ' the saved folder name is looked up.
            If ComboBox1.Items.Count = 0 Then
                GetAllOutlookContactFolders(ComboBox1, ComboBox2)
            End If

            ' Selects the entry whose text equals savedFolder; if the name appears more than once,
            ' the last match wins.
            For i = 0 To ComboBox1.Items.Count - 1
                If ComboBox1.Items(i).ToString = savedFolder Then
                    ComboBox1.SelectedIndex = i

                End If

            Next

            ' When no saved name matched, the first folder in the list is used.
            If ComboBox1.Text = "" Then
                ComboBox1.SelectedIndex = 0
            End If

            scheduledSync = 1

            ' With CheckBox2 or CheckBox5 on, a group or category must be chosen. Otherwise Label4
            ' reports it and the method returns before Sync, leaving scheduledSync at 1 and the
            ' label on the running text.
            If CheckBox2.Checked = True Then
                If ComboBox4.Text Is Nothing = False And ComboBox4.Text <> "" Then

                Else
                    Label4.Text = "Select a Gmail group to sync or Deselect Gmail Groups checkbox ..."

                    RefreshProgress()

                    Exit Sub

                End If

            End If
            If CheckBox5.Checked = True Then
                If ComboBox3.Text Is Nothing = False And ComboBox3.Text <> "" Then

                Else
                    Label4.Text = "Select a Outlook Category to sync or Deselect Outlook Categories checkbox ..."

                    RefreshProgress()
                    Exit Sub

                End If

            End If

            Sync()

            ' Reloading puts interval:00 back in Label11, which restarts the countdown.
            LoadSchedinfo()
            scheduledSync = 0

        End If

    End Sub

    Public Sub ChangeTime()
        Dim hour As Integer
        Dim xm As String
        Dim minut As Integer

        ' Parses Label11 as hours:minutes and moves it one minute earlier, borrowing an hour at
        ' minute 0. For example, 10:00 becomes 09:59 and 01:05 becomes 01:04.
        Dim a As String = Label11.Text
        Dim b As String() = a.Split(":")
        ' The string pieces convert to Integer implicitly; text that is not a number throws, and
        ' Timer1_Tick's Catch absorbs it.
        hour = b(0)
        minut = b(1)



        If minut = 0 Then

            minut = 59

            hour = hour - 1
        Else
            minut = minut - 1


        End If

        xm = hour.ToString
        ' Both parts are zero-padded to two digits so the label reaches exactly 00:00, the text
        ' Timer1_Tick waits for.
        If hour < 10 Then

            xm = "0" & xm

        End If
        xm = xm & ":"
        If minut < 10 Then

            xm = xm & "0"

        End If
        xm = xm & minut.ToString

        Label11.Text = xm
    End Sub

    Private Sub button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Turning the checkbox on starts the timer but leaves Label11 alone. With an empty label,
        ' the ticks do nothing until the settings are saved and reloaded, which writes the
        ' countdown.
        If CheckBox1.Checked = True Then
            TextBox3.Enabled = True

            Timer1.Enabled = True
        Else
            TextBox3.Enabled = False
            Timer1.Enabled = False

        End If
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            ' Process.Start opens the log with the program associated with its extension. If no
            ' program can be started, the exception derives from SystemException, so the same
            ' not-created message is shown.
            If System.IO.File.Exists(Application.UserAppDataPath & "\\Errors.Log") Then
                System.Diagnostics.Process.Start(Application.UserAppDataPath & "\\Errors.Log")

            Else

                MessageBox.Show("Error Log not yet Created...")

            End If
        Catch ex As SystemException

            MessageBox.Show("Error Log not yet Created...")

            Exit Sub

        End Try

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' app is created on first use and reused afterwards.
        If app Is Nothing Then
            app = New Outlook.Application()
        End If


        Dim objNs As Outlook.NameSpace
        Try
            ' A COMException here is met by creating a fresh Outlook.Application and asking again.
            ' An InvalidCastException is reported and logged and leaves objNs as Nothing, so the
            ' PickFolder call below fails into the second Catch and is logged too.
            objNs = app.GetNamespace("MAPI")

        Catch oExp As System.Runtime.InteropServices.COMException
            app = New Outlook.Application()
            objNs = app.GetNamespace("MAPI")
        Catch ex As InvalidCastException

            MessageBox.Show("Cant Get Namespace.Please try after repairing Outlook", "Namespace Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            WriteErrorLog("Error Fetching Folder : " & ex.Message)

        End Try


        Dim objFolder, objPFolder As Outlook.MAPIFolder

        Try

            ' PickFolder shows Outlook's folder picker and returns Nothing when the user cancels,
            ' in which case nothing is added.
            objFolder = objNs.PickFolder
            If Not (objFolder Is Nothing) Then

                objPFolder = objFolder.Parent
                If (objFolder.DefaultItemType = Outlook.OlItemType.olContactItem) Then

                    ' The name and the EntryID,StoreID pair are added together so both lists keep
                    ' the same index, and the new folder becomes the selection.
                    ComboBox1.Items.Add(objFolder.Name & " in " & objPFolder.Name)
                    ComboBox2.Items.Add(objFolder.EntryID & "," & objFolder.StoreID)
                    ComboBox1.SelectedIndex = ComboBox1.Items.Count - 1

                Else
                    MessageBox.Show("Selected folder is not a Contact Folder.Select Contact Folder and try.", "Folder Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If

        Catch ex As SystemException

            WriteErrorLog("Error Fetching Folder : " & ex.Message)

            Exit Sub

        End Try

    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        GetAllOutlookContacts()
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged

    End Sub

    Private Sub RadioButton4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' After the folder lists are loaded, the second entry is selected when there are at least
        ' two; with one or none, the selection is left as it is.
        GetAllOutlookContactFolders(ComboBox1, ComboBox2)
        If ComboBox1.Items.Count > 1 Then
            ComboBox1.SelectedIndex = 1

        End If
    End Sub


    Public Sub Create_ShortCut(ByVal TargetPath As String, ByVal ShortCutPath As String, ByVal ShortCutname As String, Optional ByVal WorkPath As String = "", Optional ByVal Window_Style As Integer = 0, Optional ByVal IconNum As Integer = 0)

        Dim Shell As Object
        Dim Shotcut As Object
        ' WScript.Shell is created late-bound through COM. Its CreateShortcut returns an object
        ' whose properties are set and then written to disk by Save.
        Shell = CreateObject("WScript.Shell")
        ' The shortcut always goes into the current user's Startup folder, so Windows starts the
        ' program at logon.
        ShortCutPath = Environment.GetFolderPath(Environment.SpecialFolder.Startup)
        ' The file name must match the "Contacts Sync.lnk" checked by Remove_shortcut and
        ' CheckStartupShortcut.
        Shotcut = Shell.CreateShortcut(ShortCutPath & "\" & ShortCutname & ".lnk")
        Shotcut.TargetPath = TargetPath
        Shotcut.WorkingDirectory = WorkPath
        Shotcut.WindowStyle = 7 '7 = Min   3 = Max   4 = Normal
        ' IconLocation takes the path plus a comma and an icon index, so IconNum 0 uses the first
        ' icon in the executable.
        Shotcut.IconLocation = TargetPath & "," & IconNum
        Shotcut.Save() ' Save The New ShortCut .
        ' The caption switches so that the next Button7 click removes the shortcut.
        Button7.Text = "Remove from Startup"
        Button7.Update()

    End Sub

    Public Sub Remove_shortcut()

        ' The file is deleted only when it exists, so a missing shortcut raises no error; the
        ' caption is reset either way.
        If System.IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.Startup) & "\Contacts Sync.lnk") = True Then

            System.IO.File.Delete(Environment.GetFolderPath(Environment.SpecialFolder.Startup) & "\Contacts Sync.lnk")
        End If
        Button7.Text = "Add to Startup"
        Button7.Update()

    End Sub

    Public Sub CheckStartupShortcut()
        ' Reads the Startup folder so the caption reflects whether the file exists, not what the
        ' last click did.
        If System.IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.Startup) & "\Contacts Sync.lnk") = True Then
            Button7.Text = "Remove from Startup"
            Button7.Update()

        Else
            Button7.Text = "Add to Startup"
            Button7.Update()
        End If


    End Sub

    ''' <summary>
    ''' The button caption is the only startup state, so these captions must match the ones set in
    ''' Create_ShortCut, Remove_shortcut and CheckStartupShortcut.
    ''' </summary>
    Private Sub Button7_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If Button7.Text = "Add to Startup" Then
            ' The executable path is the shortcut target, and the startup path is its working
            ' directory.
            Create_ShortCut(Application.ExecutablePath, "C:\", "Contacts Sync", Application.StartupPath, 0, 0)

        Else
            Remove_shortcut()

        End If

    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click


        ' Both sets of settings are saved before either is reloaded, so the controls end up
        ' showing what was written.
        SaveGmailInfo()

        SaveSchedinfo()

        MessageBox.Show("Settings Saved")

        LoadGmailInfo()

        LoadSchedinfo()

    End Sub

End Class
