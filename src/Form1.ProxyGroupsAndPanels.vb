' Proxy settings, Google contact groups, Outlook categories and the form's collapsible panel
' layout are handled here. Three check boxes gate the proxy panels: CheckBox11 switches the proxy
' on, CheckBox7 picks the system default, and CheckBox6 asks for credentials. SaveProxyInfo writes
' those flags and the host, user and password text to ProxyInfo.xml, LoadProxyInfo reads them back
' by position, and SetProxy applies them to the shared ContactsRequest cr that GetGroups creates
' on first use. Group boxes collapse to a height of 15, and chained Move and Resize handlers
' restack everything below them, down to the tab control and the form height.
Imports System.IO
Imports System.Net
Imports System.Resources
Imports System.Xml
Imports Google.Contacts
Imports Google.GData.Client
Imports Outlook = Microsoft.Office.Interop.Outlook


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' CheckBox11 gates GroupBox7; GroupBox5 and GroupBox6 then follow CheckBox7 and CheckBox6.
    ''' Unchecking it disables all three boxes. The same rule is repeated in the CheckBox7 handler
    ''' and at the end of LoadProxyInfo, so a change here must be made in all three places.
    ''' </summary>
    Private Sub CheckBox11_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox11.CheckedChanged
        If CheckBox11.Checked = True Then
            GroupBox7.Enabled = True

            ' The default proxy needs no host or credentials, so both of those panels are turned
            ' off. In the other branch GroupBox6 is only switched on: when CheckBox6 is clear, it
            ' keeps whatever state it already had.
            If CheckBox7.Checked Then
                GroupBox5.Enabled = False
                GroupBox6.Enabled = False
            ElseIf CheckBox7.Enabled Then
                GroupBox5.Enabled = True

                If CheckBox6.Checked Then
                    GroupBox6.Enabled = True
                End If

            End If
        Else
            GroupBox7.Enabled = False
            GroupBox5.Enabled = False
            GroupBox6.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' This handler applies the CheckBox7 part of the rule without consulting CheckBox11.
    ''' </summary>
    Private Sub CheckBox7_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox7.CheckedChanged
        If CheckBox7.Checked Then
            GroupBox5.Enabled = False
            GroupBox6.Enabled = False
        ElseIf CheckBox7.Enabled Then
            GroupBox5.Enabled = True

            If CheckBox6.Checked Then
                GroupBox6.Enabled = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' GroupBox6 mirrors CheckBox6 directly, whatever CheckBox7 and CheckBox11 hold.
    ''' </summary>
    Private Sub CheckBox6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox6.CheckedChanged

        If CheckBox6.Checked = True Then
            GroupBox6.Enabled = True
        Else
            GroupBox6.Enabled = False
        End If


    End Sub

    ''' <summary>
    ''' A new document is built on each call and overwrites the file. The children of Proxyinfo go
    ''' in this order: Host_Port, UsePxyCredentials, UserName, Password, Default_Proxy,
    ''' Enable_Proxy. LoadProxyInfo reads them by index 0 to 5, so the two methods must change
    ''' together.
    ''' </summary>
    Public Sub SaveProxyInfo()

        Dim xrDox As New XmlDocument
        ' The declaration is appended before the root element so that it heads the saved file.
        Dim z_nud As XmlNode = xrDox.CreateNode(XmlNodeType.XmlDeclaration, "", "")
        xrDox.AppendChild(z_nud)
        Dim Proxyinfo As XmlElement
        Dim UN_v As XmlElement
        Dim PW_d As XmlElement
        Dim DF_p As XmlElement
        Dim EN_P As XmlElement
        Dim Proxy_server As XmlElement
        Dim upxy As XmlElement

        Proxyinfo = xrDox.CreateElement("", "Proxyinfo", "")
        Proxy_server = xrDox.CreateElement("", "Host_Port", "")
        upxy = xrDox.CreateElement("", "UsePxyCredentials", "")
        UN_v = xrDox.CreateElement("", "UserName", "")
        PW_d = xrDox.CreateElement("", "Password", "")
        DF_p = xrDox.CreateElement("", "Default_Proxy", "")
        EN_P = xrDox.CreateElement("", "Enable_Proxy", "")
        Dim pxsrv As XmlText = xrDox.CreateTextNode(TextBox5.Text)
        ' The Boolean is converted implicitly to the text "True" or "False", which is the exact
        ' string LoadProxyInfo compares against.
        Dim usp As XmlText = xrDox.CreateTextNode(CheckBox6.Checked)
        Dim usrv As XmlText = xrDox.CreateTextNode(TextBox6.Text)
        Dim pxy_pwd As XmlText = xrDox.CreateTextNode(TextBox4.Text)
        Dim pxy As XmlText = xrDox.CreateTextNode(CheckBox7.Checked)
        Dim spx As XmlText = xrDox.CreateTextNode(CheckBox11.Checked)


        Proxyinfo.AppendChild(Proxy_server)
        Proxy_server.AppendChild(pxsrv)
        Proxyinfo.AppendChild(upxy)
        upxy.AppendChild(usp)

        Proxyinfo.AppendChild(UN_v)
        UN_v.AppendChild(usrv)
        Proxyinfo.AppendChild(PW_d)
        PW_d.AppendChild(pxy_pwd)
        UN_v.AppendChild(usrv)
        Proxyinfo.AppendChild(DF_p)
        DF_p.AppendChild(pxy)
        Proxyinfo.AppendChild(EN_P)
        EN_P.AppendChild(spx)

        ' The root is attached only after all six children are filled in, so the document holds
        ' just the declaration and Proxyinfo.
        xrDox.AppendChild(Proxyinfo)

        ' The path is shared with LoadProxyInfo and is per user, under the application's user data
        ' folder.
        xrDox.Save(Application.UserAppDataPath + "\\" + "ProxyInfo.xml")

    End Sub

    ''' <summary>
    ''' If the file is missing, nothing happens and the controls keep their current values.
    ''' Otherwise the first Proxyinfo element is read child by child.
    ''' </summary>
    Public Sub LoadProxyInfo()

        If File.Exists(Application.UserAppDataPath + "\\" + "ProxyInfo.xml") Then
            Dim use_pxy As String
            Dim pxy_dft As String
            Dim pxy_host As String
            Dim pxy_pwd As String
            Dim pxy_usr As String
            Dim pxy_enable As String
            Dim xDoxs As New XmlDocument

            xDoxs.Load(Application.UserAppDataPath + "\\" + "ProxyInfo.xml")
            Dim xsp As XmlNodeList = xDoxs.GetElementsByTagName("Proxyinfo")

            ' Save indents its output, but Load drops whitespace-only nodes by default, so
            ' ChildNodes 0 to 5 are exactly the six elements written by SaveProxyInfo.
            pxy_host = xsp(0).ChildNodes(0).InnerText
            use_pxy = xsp(0).ChildNodes(1).InnerText
            pxy_usr = xsp(0).ChildNodes(2).InnerText
            pxy_pwd = xsp(0).ChildNodes(3).InnerText
            pxy_dft = xsp(0).ChildNodes(4).InnerText
            pxy_enable = xsp(0).ChildNodes(5).InnerText


            TextBox5.Text = pxy_host
            ' Only the exact text "True" checks the box. Empty text, "true" or anything else
            ' leaves it unchecked.
            If use_pxy = "True" Then
                CheckBox6.Checked = True
            Else

                CheckBox6.Checked = False

            End If


            If pxy_enable = "True" Then
                ' Assigning Checked raises that box's CheckedChanged handler only when the value
                ' actually changes. CheckBox11's handler here still sees the old CheckBox7 value,
                ' because CheckBox7 is set afterwards.
                CheckBox11.Checked = True
            Else
                CheckBox11.Checked = False
            End If


            If pxy_dft = "True" Then
                CheckBox7.Checked = True
            Else
                CheckBox7.Checked = False
            End If
            TextBox6.Text = pxy_usr
            TextBox4.Text = pxy_pwd

            ' The panel states are recomputed once all three flags are restored, so the result
            ' does not depend on which handlers fired above or in what order.
            If CheckBox11.Checked = True Then
                GroupBox7.Enabled = True
                If CheckBox7.Checked Then
                    GroupBox5.Enabled = False
                    GroupBox6.Enabled = False
                ElseIf CheckBox7.Enabled Then
                    GroupBox5.Enabled = True
                    If CheckBox6.Checked Then
                        GroupBox6.Enabled = True
                    End If

                End If
            Else
                GroupBox7.Enabled = False
                GroupBox5.Enabled = False
                GroupBox6.Enabled = False

            End If

        End If

    End Sub

    ''' <summary>
    ''' This changes cr.Proxy only when CheckBox11 is checked; otherwise any proxy set earlier stays
    ''' on cr. It needs cr to exist first: with cr Nothing, the NullReferenceException is caught and
    ''' logged.
    ''' </summary>
    Public Sub SetProxy()

        Try
            If CheckBox11.Checked = True Then
                If CheckBox7.Checked Then
                    ' The proxy is taken from the system's configured settings.
                    cr.Proxy = WebProxy.GetDefaultProxy

                Else

                    ' The message does not stop execution. An empty host still reaches the Uri
                    ' constructor, which throws, and the SystemException clause logs it.
                    If TextBox5.Text = "" Then
                        MsgBox("Check Proxy Host Settings...")
                        TextBox5.Focus()
                    End If

                    Dim prx As New WebProxy(New Uri(TextBox5.Text, False))

                    If CheckBox6.Checked Then

                        ' As with the host, the warning does not return, and the credential is
                        ' built from whatever text is present.
                        If TextBox6.Text = "" Or TextBox4.Text = "" Then
                            MsgBox("Check Proxy Username and Password...")
                            TextBox6.Focus()

                        End If

                        prx.Credentials = New NetworkCredential(TextBox6.Text, TextBox4.Text)
                    Else
                        ' Without credentials the proxy gets neither an explicit credential nor
                        ' the user's default one.
                        prx.UseDefaultCredentials = False
                    End If


                    ' Local addresses are sent through the proxy as well.
                    prx.BypassProxyOnLocal = False
                    cr.Proxy = prx


                End If

            End If
        Catch ex2 As Google.GData.Client.GDataRequestException
            ' The clauses are tried in order. WebException and NullReferenceException derive from
            ' SystemException, so the SystemException clause must stay last or the clauses after
            ' it would never be reached.
            WriteErrorLog("Cant Set Proxy.Check Proxy Settings." + ex2.Message)
        Catch ex As System.Net.WebException
            WriteErrorLog("Cant Set Proxy.Check Proxy Settings." + ex.Message)
        Catch ex4 As System.NullReferenceException
            WriteErrorLog("Cant Set Proxy.Check Proxy Settings." + ex4.Message)
        Catch ex3 As System.SystemException
            WriteErrorLog("Cant Set Proxy.Check Proxy Settings." + ex3.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Save, apply, then reload, so the controls show exactly what was written to the file.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click

        SaveProxyInfo()
        SetProxy()
        MsgBox(" Proxy Settings Saved.")
        LoadProxyInfo()

    End Sub

    Private Sub NotifyIcon1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseMove

    End Sub

    ''' <summary>
    ''' Each tick alternates the tray icon by the parity of blinkTicks: an even count shows
    ''' Copy_of_Synchronizef_hcopy and an odd count shows Synchronizef_hcopy2. Counts 1, 2, 3
    ''' therefore give hcopy2, Copy_of, hcopy2.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        blinkTicks = blinkTicks + 1
        Dim res As New ResourceManager("WindowsApplication1.res", GetType(Form1).Assembly)
        Dim shown As Icon = NotifyIcon1.Icon
        If (blinkTicks Mod 2) = 0 Then
            NotifyIcon1.Icon = DirectCast(res.GetObject("Copy_of_Synchronizef_hcopy"), Icon)
        Else
            NotifyIcon1.Icon = DirectCast(res.GetObject("Synchronizef_hcopy2"), Icon)
        End If
        ' Each tick loads a new icon, so the one it replaces is released.
        shown.Dispose()
    End Sub

    Private Sub TabPage1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage1.Click

    End Sub


    ''' <summary>
    ''' Signs in if the tokens are missing and creates cr on first use. It then fetches the groups,
    ''' fills ComboBox4 and fills the parallel arrays that FindGrp searches.
    ''' </summary>
    Public Sub GetGroups()

        Try
            ' Or does not short-circuit here, but VB's string = treats Nothing as equal to "". A
            ' refresh token that is Nothing or empty therefore triggers signin without an
            ' exception.
            If oauthParameters.AccessToken Is Nothing Or oauthParameters.RefreshToken Is Nothing Or oauthParameters.RefreshToken = "" Then
                signin()
            End If

            ' cr is created once and then reused. Later proxy changes reach it only through
            ' SetProxy, for example from Button9. SetProxy is called after cr exists because it
            ' writes cr.Proxy.
            If cr Is Nothing Then
                Rs = New RequestSettings("Gmail Sync", oauthParameters)
                cr = New ContactsRequest(Rs)
                SetProxy()
                Rs.PageSize = 100
                Rs.AutoPaging = True

            End If

            groupFeed = cr.GetGroups()

            Dim i As Integer = 0
            ' Index 0 of ComboBox4 is blank, so the group at array index i appears at combo index
            ' i+1.
            ComboBox4.Items.Clear()
            ComboBox4.Items.Add("")
            For Each g As Group In groupFeed.Entries
                ' groupTitles, groupSelfUris and groupIds are parallel arrays filled at the same
                ' index. groupCount ends as the number of groups read, e.g. 3 groups give indices 0
                ' to 2 and groupCount = 3.
                groupTitles(i) = g.Title.TrimStart.TrimEnd
                ComboBox4.Items.Add(groupTitles(i))
                ComboBox4.Update()
                groupSelfUris(i) = g.GroupEntry.SelfUri.ToString
                groupIds(i) = g.Id
                i = i + 1
                groupCount = i

            Next
        Catch ex As Google.GData.Client.InvalidCredentialsException
            ' Only a failure is logged. If GetGroups itself throws, the combo box keeps its old
            ' items; a failure during the loop leaves it partly filled. Other exception types
            ' reach the caller.
            WriteErrorLog("Cant Fetch Groups." + ex.Message)

        Catch ex2 As Google.GData.Client.GDataRequestException
            WriteErrorLog("Cant Fetch Groups." + ex2.Message)

        Catch ex3 As System.Net.WebException
            WriteErrorLog("Cant Fetch Groups." + ex3.Message)

        Catch ex4 As System.NullReferenceException
            WriteErrorLog("Cant Fetch Groups." + ex4.Message)

        End Try

    End Sub

    ''' <summary>
    ''' The reverse lookup goes from a group's self URI to its title through the parallel arrays.
    ''' Array.IndexOf compares with Equals, so the match is exact and case-sensitive. If href equals
    ''' groupSelfUris(2), the result is groupTitles(2); with no match it is "".
    ''' </summary>
    Function FindGrp(ByVal href As String) As String

        Dim res As String = ""
        Dim index As Integer = -1

        index = Array.IndexOf(groupSelfUris, href)
        If index > -1 Then
            res = groupTitles(index)

        End If
        Return res

    End Function

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click

        ' Update repaints the label right away, because the fetch runs on the UI thread and would
        ' block normal painting.
        Label4.Text = "Fetching Outlook Categories"
        Label4.Update()
        GetOutlookCategories()
        If savedCategory IsNot Nothing Then
            ' The test > 0 skips both "not found" (-1) and the blank entry at index 0, so only a
            ' real category is reselected.
            If ComboBox3.Items.IndexOf(savedCategory) > 0 Then
                ComboBox3.SelectedIndex = ComboBox3.Items.IndexOf(savedCategory)
            End If

        End If
        ComboBox3.Update()
        Label4.Text = ""
        Label4.Update()

    End Sub

    ''' <summary>
    ''' The Outlook instance in app is reused. A COMException from GetNamespace triggers one retry
    ''' with a fresh Application, and a failure of that retry is not caught here.
    ''' </summary>
    Public Sub GetOutlookCategories()
        Dim otns As Outlook.NameSpace
        Try

            Try
                If app Is Nothing Then
                    app = New Outlook.Application
                End If

                otns = app.GetNamespace("MAPI")
            Catch ex2 As System.Runtime.InteropServices.COMException

                app = New Outlook.Application
                otns = app.GetNamespace("MAPI")

            End Try


            ' Outlook collections are 1-based, so categories 1 to Count land at combo indices 1 to
            ' Count after the blank entry; three categories fill indices 1 to 3. With no
            ' categories, only the blank entry remains.
            ComboBox3.Items.Clear()
            ComboBox3.Items.Add("")
            Dim j As Integer = 1

            For j = 1 To otns.Categories.Count


                ComboBox3.Items.Add(otns.Categories.Item(j).Name)


            Next

        Catch ex As System.AccessViolationException

            WriteErrorLog("Using Outlook 2003?. Cant fetch Outlook Categories." + ex.Message)


        End Try

    End Sub

    Private Sub CheckBox5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim chk As Boolean = CheckBox5.Checked
    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim chk As Boolean = CheckBox2.Checked

    End Sub

    ''' <summary>
    ''' This is the Google groups counterpart of Button10, with the same &gt; 0 rule for reselecting
    ''' savedGroup.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click

        Label4.Text = "Fetching Google Groups"
        Label4.Update()
        GetGroups()
        If savedGroup IsNot Nothing Then
            If ComboBox4.Items.IndexOf(savedGroup) > 0 Then
                ComboBox4.SelectedIndex = ComboBox4.Items.IndexOf(savedGroup)
            End If

        End If
        ComboBox4.Update()
        Label4.Text = ""
        Label4.Update()

    End Sub

    Private Sub Button11_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If GroupBox9.Visible = False Then

        End If

    End Sub

    ''' <summary>
    ''' This is a one-shot fetch: the handler stops Timer3 at its end, so each Start runs it once.
    ''' GroupBox3 and GroupBox9 are disabled while it runs. CheckBox5 gates the Outlook categories
    ''' and CheckBox2 gates the Google groups.
    ''' </summary>
    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick

        GroupBox3.Enabled = False
        GroupBox9.Enabled = False
        If CheckBox5.Checked Then


            Label4.Text = "Fetching outlook Categories"
            RefreshProgress()
            GetOutlookCategories()
            If savedCategory IsNot Nothing Then
                If ComboBox3.Items.IndexOf(savedCategory) > 0 Then
                    ComboBox3.SelectedIndex = ComboBox3.Items.IndexOf(savedCategory)
                End If

            End If
            ComboBox3.Update()
        End If
        If CheckBox2.Checked Then

            Label4.Text = "Fetching Google Groups"
            RefreshProgress()
            GetGroups()

            If savedGroup IsNot Nothing Then
                If ComboBox4.Items.IndexOf(savedGroup) > 0 Then
                    ComboBox4.SelectedIndex = ComboBox4.Items.IndexOf(savedGroup)

                End If
            End If

        End If
        ComboBox4.Update()
        Label4.Text = ""
        Label4.Update()

        GroupBox3.Enabled = True
        GroupBox9.Enabled = True
        ComboBox4.Update()
        ComboBox3.Update()
        ' Stopping here prevents the fetch from running again on the next interval.
        Timer3.Stop()
    End Sub


    Private Sub Button11_Click_2(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' A height of exactly 15 is the collapsed marker. Expanding restores the stored
    ''' groupbox1_height and turns AutoSize back on. Collapsing keeps the width the box had while
    ''' autosized, then shrinks it. The button shows "+" when collapsed and "-" when expanded.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        If GroupBox1.Height = 15 Then
            GroupBox1.Height = groupbox1_height
            GroupBox1.AutoSize = True
            Button12.Text = "-"

        Else
            Dim w = GroupBox1.Width
            GroupBox1.AutoSize = False
            GroupBox1.Height = 15
            GroupBox1.Width = w
            Button12.Text = "+"
        End If
    End Sub

    ''' <summary>
    ''' GroupBox2 is stacked 6 px below GroupBox1, and GroupBox1's width spreads to the other boxes,
    ''' the tab control (+36) and the form (+75). With Top 10 and Height 100, GroupBox2.Top becomes
    ''' 116. That move sets off a chain: GroupBox2.Move moves GroupBox3, then GroupBox4, then
    ''' Label4, then TabControl1.Height, then the form height.
    ''' </summary>
    Private Sub GroupBox1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Resize
        GroupBox2.Top = GroupBox1.Height + GroupBox1.Top + 6
        GroupBox2.Width = GroupBox1.Width
        GroupBox3.Width = GroupBox1.Width
        GroupBox4.Width = GroupBox1.Width
        GroupBox9.Width = GroupBox1.Width
        TabControl1.Width = GroupBox1.Width + 36
        Me.Width = GroupBox1.Width + 75
    End Sub

    ''' <summary>
    ''' Each toggle button sits 6 px above the top of its box, and the next box follows 6 px below
    ''' this one.
    ''' </summary>
    Private Sub GroupBox2_Move(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox2.Move
        Button13.Top = GroupBox2.Top - 6
        GroupBox3.Top = GroupBox2.Height + GroupBox2.Top + 6

    End Sub


    ''' <summary>
    ''' This is the same toggle as Button12, applied to GroupBox2.
    ''' </summary>
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        If GroupBox2.Height = 15 Then
            GroupBox2.Height = groupbox2_height
            GroupBox2.AutoSize = True
            Button13.Text = "-"
        Else
            Dim w = GroupBox2.Width
            GroupBox2.AutoSize = False
            GroupBox2.Width = w
            GroupBox2.Height = 15
            Button13.Text = "+"
        End If
    End Sub

    ''' <summary>
    ''' This is the same toggle, applied to GroupBox3.
    ''' </summary>
    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        If GroupBox3.Height = 15 Then
            GroupBox3.Height = groupbox3_height
            GroupBox3.AutoSize = True
            Button14.Text = "-"
        Else
            Dim w = GroupBox3.Width
            GroupBox3.AutoSize = False
            GroupBox3.Width = w
            GroupBox3.Height = 15
            Button14.Text = "+"
        End If
    End Sub

    ''' <summary>
    ''' This is the same toggle, applied to GroupBox4.
    ''' </summary>
    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        If GroupBox4.Height = 15 Then
            GroupBox4.Height = groupbox4_height
            GroupBox4.AutoSize = True
            Button15.Text = "-"
        Else
            Dim w = GroupBox4.Width
            GroupBox4.AutoSize = False
            GroupBox4.Width = w
            GroupBox4.Height = 15
            Button15.Text = "+"

        End If
    End Sub

    ''' <summary>
    ''' This is the same toggle for GroupBox9. GroupBox9's Move handler moves only its button, so it
    ''' is not part of the restacking chain.
    ''' </summary>
    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        If GroupBox9.Height = 15 Then
            GroupBox9.Height = groupbox9_height
            GroupBox9.AutoSize = True
            Button16.Text = "-"
        Else
            Dim w = GroupBox9.Width
            GroupBox9.AutoSize = False
            GroupBox9.Width = w
            GroupBox9.Height = 15
            Button16.Text = "+"

        End If
    End Sub

    ''' <summary>
    ''' A collapse or expand changes the height but not Top, which raises Resize but not Move. This
    ''' handler restacks GroupBox3 in that case.
    ''' </summary>
    Private Sub GroupBox2_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox2.Resize
        GroupBox3.Top = GroupBox2.Height + GroupBox2.Top + 6
    End Sub

    Private Sub GroupBox3_Move(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox3.Move
        Button14.Top = GroupBox3.Top - 6
        GroupBox4.Top = GroupBox3.Height + GroupBox3.Top + 6
    End Sub

    Private Sub GroupBox3_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox3.Resize
        GroupBox4.Top = GroupBox3.Height + GroupBox3.Top + 6

    End Sub

    ''' <summary>
    ''' Label4 sits 5 px below GroupBox4 and is the last link in the first panel chain.
    ''' </summary>
    Private Sub GroupBox4_Move(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox4.Move
        Button15.Top = GroupBox4.Top - 6
        Label4.Top = GroupBox4.Height + GroupBox4.Top + 5

    End Sub

    Private Sub GroupBox4_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox4.Resize

        Label4.Top = GroupBox4.Height + GroupBox4.Top + 5

    End Sub

    Private Sub GroupBox9_Move(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox9.Move
        Button16.Top = GroupBox9.Top - 6
    End Sub

    Private Sub GroupBox9_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Label4_Move(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label4.Move

        ' The tab control is sized 53 px below Label4. With Label4.Top at 400, the tab control
        ' height becomes 453, and TabControl1_Resize then makes the form 494.
        TabControl1.Height = Label4.Top + 53
        TabControl1.Refresh()

    End Sub

    Private Sub TabControl1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.Resize

        ' The form is kept 41 px taller than the tab control. Both Label4_Move and Button9_Move
        ' set the tab control height, so whichever runs last wins.
        Me.Height = TabControl1.Height + 41
        Me.Refresh()

    End Sub


    ''' <summary>
    ''' This toggle, and those for GroupBox7, GroupBox5 and GroupBox6, does not save and restore the
    ''' width when collapsing.
    ''' </summary>
    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click
        If GroupBox8.Height = 15 Then
            GroupBox8.Height = groupbox8_height
            GroupBox8.AutoSize = True
            Button17.Text = "-"
        Else
            GroupBox8.AutoSize = False
            GroupBox8.Height = 15
            Button17.Text = "+"
        End If
    End Sub

    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click
        If GroupBox7.Height = 15 Then
            GroupBox7.Height = groupbox7_height
            GroupBox7.AutoSize = True
            Button18.Text = "-"
        Else
            GroupBox7.AutoSize = False
            GroupBox7.Height = 15
            Button18.Text = "+"
        End If
    End Sub

    Private Sub Button19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button19.Click
        If GroupBox5.Height = 15 Then
            GroupBox5.AutoSize = True
            GroupBox5.Height = groupbox5_height
            Button19.Text = "-"
        Else
            GroupBox5.AutoSize = False
            GroupBox5.Height = 15
            Button19.Text = "+"
        End If
    End Sub

    Private Sub Button20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button20.Click
        If GroupBox6.Height = 15 Then
            GroupBox6.AutoSize = True
            GroupBox6.Height = groupbox6_height
            Button20.Text = "-"
        Else
            GroupBox6.AutoSize = False
            GroupBox6.Height = 15
            Button20.Text = "+"
        End If
    End Sub

    ''' <summary>
    ''' Expanding GroupBox10 only turns AutoSize on; no stored height is restored.
    ''' </summary>
    Private Sub Button25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button25.Click
        If GroupBox10.Height = 15 Then
            GroupBox10.AutoSize = True
            Button25.Text = "-"
        Else
            GroupBox10.AutoSize = False
            GroupBox10.Height = 15
            Button25.Text = "+"
        End If
    End Sub

    Private Sub Button28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button28.Click
        If GroupBox11.Height = 15 Then
            GroupBox11.AutoSize = True
            Button28.Text = "-"
        Else
            GroupBox11.AutoSize = False
            GroupBox11.Height = 15
            Button28.Text = "+"
        End If
    End Sub

    ''' <summary>
    ''' The second panel chain uses 18 px gaps: GroupBox8, then GroupBox7, GroupBox5 and GroupBox6,
    ''' then Button9 16 px below, and finally the tab control height.
    ''' </summary>
    Private Sub GroupBox5_Move(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox5.Move
        Button19.Top = GroupBox5.Top - 6
        GroupBox6.Top = GroupBox5.Height + GroupBox5.Top + 18

    End Sub

    Private Sub GroupBox5_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox5.Resize
        GroupBox6.Top = GroupBox5.Height + GroupBox5.Top + 18
    End Sub

    Private Sub GroupBox7_Move(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox7.Move
        Button18.Top = GroupBox7.Top - 6
        GroupBox5.Top = GroupBox7.Height + GroupBox7.Top + 18

    End Sub

    Private Sub GroupBox7_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox7.Resize
        GroupBox5.Top = GroupBox7.Height + GroupBox7.Top + 18
    End Sub

    Private Sub GroupBox8_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox8.Resize
        GroupBox7.Top = GroupBox8.Height + GroupBox8.Top + 18
    End Sub

    Private Sub GroupBox6_Move(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox6.Move
        Button20.Top = GroupBox6.Top - 6
        Button9.Top = GroupBox6.Height + GroupBox6.Top + 16
    End Sub

    Private Sub GroupBox6_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox6.Resize
        Button9.Top = GroupBox6.Height + GroupBox6.Top + 16
    End Sub

    Private Sub Button9_Move(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Move
        ' Button9 drives the tab control height 184 px below it, which the form height then
        ' follows.
        TabControl1.Height = Button9.Top + 184
        TabControl1.Refresh()
    End Sub

    ''' <summary>
    ''' AutoSize is turned off before the heights are set, so autosizing cannot override the
    ''' collapsed height of 15. Only GroupBox1's width is kept, because its Resize handler copies
    ''' that width to the other boxes.
    ''' </summary>
    Private Sub Button22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button22.Click
        Dim w = GroupBox1.Width
        GroupBox1.AutoSize = False
        GroupBox2.AutoSize = False
        GroupBox3.AutoSize = False
        GroupBox4.AutoSize = False
        GroupBox9.AutoSize = False
        GroupBox5.AutoSize = False
        GroupBox6.AutoSize = False
        GroupBox7.AutoSize = False
        GroupBox8.AutoSize = False
        GroupBox10.AutoSize = False
        GroupBox11.AutoSize = False

        GroupBox1.Width = w

        GroupBox1.Height = 15
        GroupBox2.Height = 15
        GroupBox3.Height = 15
        GroupBox4.Height = 15

        GroupBox5.Height = 15
        GroupBox6.Height = 15
        GroupBox7.Height = 15
        GroupBox8.Height = 15
        GroupBox9.Height = 15
        GroupBox10.Height = 15
        GroupBox11.Height = 15

        Button12.Text = "+"
        Button13.Text = "+"
        Button14.Text = "+"
        Button15.Text = "+"
        Button16.Text = "+"

        Button17.Text = "+"
        Button18.Text = "+"
        Button19.Text = "+"
        Button20.Text = "+"
        Button25.Text = "+"


        Button28.Text = "+"



    End Sub

    ''' <summary>
    ''' Expanding here relies on AutoSize alone; none of the stored heights are used. The form
    ''' height is then set directly from Label4's position.
    ''' </summary>
    Private Sub Button23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button23.Click
        GroupBox1.AutoSize = True
        GroupBox2.AutoSize = True
        GroupBox3.AutoSize = True
        GroupBox4.AutoSize = True
        GroupBox9.AutoSize = True
        GroupBox5.AutoSize = True
        GroupBox6.AutoSize = True
        GroupBox7.AutoSize = True
        GroupBox8.AutoSize = True
        GroupBox10.AutoSize = True
        GroupBox11.AutoSize = True

        Me.Height = Label4.Top + 100
        Button12.Text = "-"
        Button13.Text = "-"
        Button14.Text = "-"
        Button15.Text = "-"
        Button16.Text = "-"

        Button17.Text = "-"
        Button18.Text = "-"
        Button19.Text = "-"
        Button20.Text = "-"
        Button25.Text = "-"
        Button28.Text = "-"

    End Sub

    Private Sub Button24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        GetAllOutlookContacts()
    End Sub

    ''' <summary>
    ''' ComboBox5 holds the display names and ComboBox6 holds "EntryID,StoreID" at the same index.
    ''' Both lists must stay aligned for this index copy to select the matching IDs.
    ''' </summary>
    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        ComboBox6.SelectedIndex = ComboBox5.SelectedIndex
    End Sub



    Private Sub button21_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles button21.Click
        ' The help page is opened by the shell from the application's startup folder.
        Process.Start(Application.StartupPath + "\\help.htm")

    End Sub


    ''' <summary>
    ''' The settings are saved, then reloaded so the controls show what was stored.
    ''' </summary>
    Private Sub Button24_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button24.Click
        SaveGmailInfo()
        SaveSchedinfo()
        MessageBox.Show("Settings Saved")
        LoadGmailInfo()
        LoadSchedinfo()

    End Sub

    ''' <summary>
    ''' If the InvalidCastException path runs, otns stays unset. The PickFolder call below then
    ''' throws, and the SystemException clause logs that error.
    ''' </summary>
    Private Sub Button27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button27.Click
        If app Is Nothing Then
            app = New Outlook.Application
        End If

        Dim otns As Outlook.NameSpace

        Try
            otns = app.GetNamespace("MAPI")
        Catch ex2 As System.Runtime.InteropServices.COMException

            app = New Outlook.Application
            otns = app.GetNamespace("MAPI")

        Catch ex3 As System.InvalidCastException
            MessageBox.Show("Cant Get Namespace.Please try after repairing Outlook", "Namespace Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            WriteErrorLog("Error Fetching Folder : " + ex3.Message)
        End Try


        Dim flder As Outlook.MAPIFolder
        Dim pfld As Outlook.MAPIFolder
        Try
            ' PickFolder shows Outlook's folder picker and returns Nothing when the user cancels.
            ' Only contact folders are added, as "Name in ParentName" plus their IDs, and the new
            ' entry is selected.
            flder = otns.PickFolder
            If flder IsNot Nothing Then
                pfld = flder.Parent
                If flder.DefaultItemType = Outlook.OlItemType.olContactItem Then

                    ComboBox5.Items.Add(flder.Name + " in " + pfld.Name)
                    ComboBox6.Items.Add(flder.EntryID + "," + flder.StoreID)
                    ComboBox5.SelectedIndex = ComboBox5.Items.Count - 1
                Else
                    MessageBox.Show("Selected folder is not a Contact Folder.Select Contact Folder and try.", "Folder Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)


                End If


            End If
        Catch ex As SystemException

            WriteErrorLog("Error Fetching Folder : " + ex.Message)


        End Try

    End Sub

    Private Sub Button26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button26.Click

        ' The second entry is selected only when the list holds at least two items.
        GetAllOutlookContactFolders(ComboBox5, ComboBox6)

        If ComboBox5.Items.Count > 1 Then
            ComboBox5.SelectedIndex = 1

        End If

    End Sub


    ''' <summary>
    ''' GroupBox11 is stacked 6 px below GroupBox10 whenever GroupBox10 changes size.
    ''' </summary>
    Private Sub GroupBox10_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox10.Resize

        GroupBox11.Top = GroupBox10.Height + GroupBox10.Top + 6


    End Sub

End Class
