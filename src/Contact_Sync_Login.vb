''' <summary>
''' Drives an embedded browser through sign-in and consent to capture an authorisation code. Each
''' page load fills the Email and Passwd inputs from Form1.usr and Form1.pwd and clicks any sign-in
''' or account-chooser element. When the title starts with "Success code", the rest of the title
''' goes into gcode and the window hides. Timer1 polls alongside: while Form1.logout is 1 it clicks
''' a "Sign out" link, otherwise it clicks the approve-access button and stops.
''' </summary>
Public Class Contact_Sync_Login
    Public gcode As String = "" 'contains authorisation code
    Dim btn3 As HtmlElement
    Public signInClicks As Integer = 1

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Me.WebBrowser1.Document Is Nothing = False Then
            If Form1.logout = 1 Then
                Dim coll As HtmlElementCollection = WebBrowser1.Document.GetElementsByTagName("a")

                For Each el As HtmlElement In coll

                    Try

                        If el.InnerText Is Nothing = False Then
                            If el.InnerText.Contains("Sign out") Then

                                ' btn3 is a field, so it keeps the last matching link, even across
                                ' ticks.
                                btn3 = el
                            End If
                        End If

                    Catch ex As System.SystemException

                    End Try
                Next

                If btn3 Is Nothing = False Then
                    If btn3.Enabled = True Then
                        btn3.InvokeMember("click")
                    End If
                    ' Cleared whenever a link was found, even a disabled, unclicked one, so later
                    ' ticks take the approve branch.
                    Form1.logout = 0
                End If
            Else

                Dim btn2 As HtmlElement = Me.WebBrowser1.Document.GetElementById("submit_approve_access")
                If btn2 Is Nothing = False Then

                    If btn2.Enabled = True Then
                        btn2.InvokeMember("click")
                        ' Stopping the timer prevents clicking approve again on later ticks.
                        Timer1.Enabled = False

                    Else
                        Me.WebBrowser1.Document.Focus()
                    End If

                End If

            End If
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Process.Start(Form1.authorizationUrl)
    End Sub


    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        Dim wb As WebBrowser = CType(sender, WebBrowser)
        Dim elems As HtmlElementCollection = wb.Document.GetElementsByTagName("INPUT")


        For Each el As HtmlElement In elems
            If el.Name = "Email" Then
                el.SetAttribute("Value", Form1.usr)
                ' An Email input means a login page is showing, so a pending sign-out is treated
                ' as done.
                Form1.logout = 0
            End If
            If el.Name = "Passwd" Then
                el.SetAttribute("Value", Form1.pwd)
            End If
        Next
        Dim doc As HtmlDocument = WebBrowser1.Document

        Dim btn As HtmlElement = doc.GetElementById("signIn")
        Dim btn1 As HtmlElement = doc.GetElementById("choose-account-0")
        If btn Is Nothing = False Then
            btn.InvokeMember("click")


            signInClicks = signInClicks + 1
            ' signInClicks starts at 1, so the window is disposed on the fifth load that shows a
            ' sign-in button.
            If signInClicks > 5 Then

                Me.Dispose()
            End If
        End If
        If btn1 Is Nothing = False Then
            btn1.InvokeMember("click")

        End If
        If doc.Title.Length > 12 Then
            If Strings.Left(doc.Title, 12) = "Success code" Then
                ' Skips the 12-character prefix plus one separator, e.g. "Success code=abc" (16)
                ' keeps the last 3 characters, "abc"; the length check keeps the count
                ' non-negative.
                gcode = Strings.Right(doc.Title, doc.Title.Length - 13)
                WebBrowser1.DocumentText = "Authentication Successful - taking back to Contact Sync...Please Wait"
                Me.Hide()

            End If
        End If
    End Sub


End Class
