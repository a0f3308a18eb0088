Imports Google.Contacts
Imports Google.GData.Client

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public authorizationUrl As String
    Public logout As Integer
    Dim groupCount As Integer
    Dim groupFeed As Feed(Of Group)
    Dim blinkTicks As Integer
    ' The profile (currentProfile) whose Google account signed in last.
    Dim signedin As Integer

    ''' <summary>
    ''' Signs the profile in currentProfile in to Google: the sign-in window opens the authorization
    ''' URL and hides itself with the code once the page shows "Success code"; closing it leaves the
    ''' program signed out. The code is exchanged for the tokens in oauthParameters.
    ''' </summary>
    Public Sub signin()
        oauthParameters.AccessToken = Nothing
        oauthParameters.RefreshToken = Nothing
        oauthParameters.ClientId = TextBox13.Text
        oauthParameters.ClientSecret = TextBox14.Text
        oauthParameters.RedirectUri = "urn:ietf:wg:oauth:2.0:oob"
        oauthParameters.Scope = "https://www.google.com/m8/feeds/"
        authorizationUrl = OAuthUtil.CreateOAuth2AuthorizationUrl(oauthParameters)
        cr = Nothing
        If signedin <> currentProfile Then
            logout = 1
        End If

        Dim login As Contact_Sync_Login = My.Forms.Contact_Sync_Login
        login.gcode = ""
        login.signInClicks = 1
        login.Timer1.Enabled = True
        login.Show()
        login.WebBrowser1.Navigate(authorizationUrl)
        ' Button34 may bring the token in while the window waits.
        While login.gcode = "" And oauthParameters.AccessToken = "" And Not login.IsDisposed AndAlso login.Visible
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        If Not login.IsDisposed Then
            login.Hide()
        End If
        If login.gcode <> "" Then
            Try
                GetToken(login.gcode)
            Catch ex As System.Net.WebException
                WriteErrorLog("Cant Sign in." + ex.Message)
            End Try
        End If
    End Sub

    Sub GetToken(ByVal code As String)
        oauthParameters.AccessCode = code
        OAuthUtil.GetAccessToken(oauthParameters)
        signedin = currentProfile
        cr = Nothing
    End Sub

    Private Sub Button33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button33.Click
        usr = usr1
        pwd = pwd1
        currentProfile = 1
        signin()
        If oauthParameters.AccessToken = "" Then
            Label22.Text = "Not signed in."
        Else
            Label22.Text = "Signed in to Google."
            GetGroups()
        End If
    End Sub

    ''' <summary>
    ''' The manual route: the code that the default browser showed for authorizationUrl is pasted
    ''' into TextBox9.
    ''' </summary>
    Private Sub Button34_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button34.Click
        ' Before any sync has chosen a profile, the code signs profile 1 in.
        If currentProfile = 0 Then
            currentProfile = 1
        End If
        Try
            GetToken(TextBox9.Text.Trim)
            Label23.Text = "Signed in to Google."
        Catch ex As System.Net.WebException
            Label23.Text = "Sign in failed. " + ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Synchronizes the chosen Outlook folder with the Google account of profile currentProfile in
    ''' the direction that RadioButton1 (Outlook is master) or RadioButton2 (Gmail is master) sets.
    ''' The index of the other side is read first; each source row then goes to the writer that fits
    ''' it. New Gmail contacts that the writers queued in newGmailContacts are sent as batch
    ''' inserts.
    ''' </summary>
    Public Sub Sync()
        Button6.Enabled = False
        startAnimation()
        CNT_OK = 0
        cnt_run = 0
        gmailFetchFailed = False
        If scheduledSync = 1 Then
            syncResult = ""
            currentProfile = 1
            usr = usr1
            pwd = pwd1
            newGmailContacts.Clear()
        End If
        Try
            Dim msg As String = SyncRows()
            If msg Is Nothing Then
                msg = CNT_OK & " contacts synchronized. "
            End If
            syncResult = syncResult & msg
            Label4.Text = syncResult
        Finally
            RefreshProgress()
            StopAnimation()
            Button6.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when the rows were synchronized, else the reason it stopped.
    ''' </summary>
    Function SyncRows() As String
        If ComboBox1.Items.Count = 0 Then
            GetAllOutlookContactFolders(ComboBox1, ComboBox2)
        End If
        If ComboBox1.SelectedIndex < 0 Then
            Return "Select an Outlook folder to sync. "
        End If
        If oauthParameters.AccessToken = "" Or signedin <> currentProfile Then
            signin()
        End If
        If oauthParameters.AccessToken = "" Then
            Return "Not signed in to Google. "
        End If
        Dim grp As String = ComboBox4.Text
        GetGroups()
        If ComboBox4.Items.IndexOf(grp) > 0 Then
            ComboBox4.SelectedIndex = ComboBox4.Items.IndexOf(grp)
        End If

        Label4.Text = "Fetching contacts ..."
        RefreshProgress()
        ClearIndexes()
        If RadioButton1.Checked Then
            Try
                If CheckBox2.Checked Then
                    GetAllGmailContactsToIndexGrp()
                Else
                    GetAllGmailContactsToIndex()
                End If
            Catch ex As System.NullReferenceException
                gmailFetchFailed = True
            End Try
            If gmailFetchFailed Or f Is Nothing Then
                Return "Cant fetch Gmail contacts. Check Firewall and Proxy settings. "
            End If
            ClearContactRows()
            cnt = 0
            If CheckBox5.Checked Then
                GetAllOutlookContactsGroup()
            Else
                GetAllOutlookContacts()
            End If
        Else
            ClearContactRows()
            cnt = 0
            GetAllOutlookContacts()
            If CheckBox2.Checked Then
                ClearContactRows()
                GetAllGmailContactsGrp()
            Else
                GetAllGmailContacts()
            End If
            If gmailFetchFailed Or f Is Nothing Then
                Return "Cant fetch Gmail contacts. Check Firewall and Proxy settings. "
            End If
        End If

        Dim n As Integer = cnt
        For i = 1 To n
            Label4.Text = "Synchronizing contact " & i & "/" & n
            RefreshProgress()
            Dim r(36) As String
            For c = 0 To 36
                r(c) = contactRows(i, c)
            Next
            ' Column 23 is the business fax and 24 the home fax; the writers take the home fax
            ' first. No fetch reads a photo.
            If r(27) <> "" Or r(28) <> "" Or r(29) <> "" Then
                If RadioButton1.Checked Then
                    SyncGmail(r(0), r(1), r(2), r(3), r(4), r(5), r(6), r(7), r(8), r(9), r(10), r(11), r(12), r(13), r(14), r(15), r(16), r(17), r(18), r(19), r(20), r(21), r(22), r(24), r(23), r(25), r(26), r(27), r(28), r(29), r(30), r(31), r(32), r(33), r(34), Nothing, r(36))
                Else
                    SyncOutlook(r(0), r(1), r(2), r(3), r(4), r(5), r(6), r(7), r(8), r(9), r(10), r(11), r(12), r(13), r(14), r(15), r(16), r(17), r(18), r(19), r(20), r(21), r(22), r(24), r(23), r(25), r(26), r(27), r(28), r(29), r(30), r(31), r(32), r(33), r(34), Nothing)
                End If
            ElseIf r(1) <> "" Or r(2) <> "" Or r(3) <> "" Then
                If RadioButton1.Checked Then
                    SyncGmailBlank(r(1), r(2), r(3), r(4), r(5), r(6), r(7), r(8), r(9), r(10), r(11), r(12), r(13), r(14), r(15), r(16), r(17), r(18), r(19), r(20), r(21), r(22), r(24), r(23), r(25), r(31), r(32), r(33), r(34), Nothing)
                Else
                    SyncOutlookBlank(r(1), r(2), r(3), r(4), r(5), r(6), r(7), r(8), r(9), r(10), r(11), r(12), r(13), r(14), r(15), r(16), r(17), r(18), r(19), r(20), r(21), r(22), r(24), r(23), r(25), r(31), r(32), r(33), r(34), Nothing)
                End If
            ElseIf r(32) <> "" Then
                If RadioButton1.Checked Then
                    SyncGmailBlank2(r(4), r(5), r(6), r(7), r(8), r(9), r(10), r(11), r(12), r(13), r(14), r(15), r(16), r(17), r(18), r(19), r(20), r(21), r(22), r(24), r(23), r(25), r(31), r(32), r(33), r(34), Nothing)
                Else
                    SyncOutlookBlank2(r(4), r(5), r(6), r(7), r(8), r(9), r(10), r(11), r(12), r(13), r(14), r(15), r(16), r(17), r(18), r(19), r(20), r(21), r(22), r(24), r(23), r(25), r(31), r(32), r(33), r(34), Nothing)
                End If
            End If
        Next

        ' A batch request takes at most 100 entries.
        For k = 0 To newGmailContacts.Count - 1 Step 100
            Label4.Text = "Adding new contacts to Gmail ..."
            RefreshProgress()
            For Each c As Contact In cr.Batch(newGmailContacts.GetRange(k, Math.Min(100, newGmailContacts.Count - k)), f, GDataBatchOperationType.insert).Entries
                If c.BatchData.Status.Code = 201 Then
                    cnt_run = cnt_run + 1
                    CNT_OK = CNT_OK + 1
                Else
                    WriteErrorLog("Error at Inserting New Gmail Contact " & c.Name.FullName)
                End If
            Next
        Next
        newGmailContacts.Clear()
        Return Nothing
    End Function

End Class
