Imports Google.Contacts
Imports Google.GData.Contacts
Imports Google.GData.Client
Imports Google.GData.Extensions

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox

    Public usr As String
    Public pwd As String
    Public usr1 As String
    Public pwd1 As String
    Public usr2 As String
    Public pwd2 As String
    ''' <summary>
    ''' Dispose followed by End stops the whole process at once, so no later form events run.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Dispose()
        End
    End Sub

    ''' <summary>
    ''' Does nothing when GmailInfo.xml is absent. Otherwise it reads the children of the first
    ''' Gmailinfo element by position: 0 is the user name, 1 the password, 2 the second user name
    ''' and 3 the second password. This order must match the order in which SaveGmailInfo appends
    ''' them. Both passwords go through Decrypt before they reach the text boxes and fields.
    ''' </summary>
    Sub LoadGmailInfo()
        Dim usert As String
        Dim pwdt As String
        Dim usr1t As String
        Dim pwd1t As String
        If IO.File.Exists(Application.UserAppDataPath + "\\GmailInfo.xml") Then
            Dim xmldoc As New System.Xml.XmlDocument
            xmldoc.Load(Application.UserAppDataPath + "\\GmailInfo.xml")
            Dim xmlnode As System.Xml.XmlNodeList = xmldoc.GetElementsByTagName("Gmailinfo")
            usert = xmlnode(0).ChildNodes(0).InnerText
            pwdt = Decrypt(xmlnode(0).ChildNodes(1).InnerText)
            TextBox1.Text = usert
            ' usr and usr1 both get the first user name, and pwd and pwd1 the first password. usr2
            ' and pwd2 get the second pair.
            usr = usert
            usr1 = usert
            TextBox2.Text = pwdt
            pwd = pwdt
            pwd1 = pwdt
            usr1t = xmlnode(0).ChildNodes(2).InnerText
            pwd1t = Decrypt(xmlnode(0).ChildNodes(3).InnerText)
            usr2 = usr1t
            pwd2 = pwd1t
            TextBox8.Text = usr1t
            TextBox7.Text = pwd1t
        End If
    End Sub
    ''' <summary>
    ''' Reverses only the character shift of Encrypt and skips the user-key step, so it suits only
    ''' input that was never protected.
    ''' </summary>
    Public Function Decrypt1(ByVal pl As String)
        Dim st As String = ""
        Dim strTemp As String
        Dim c As Char
        Dim l As Integer = 5
        Dim k As Integer = 0
        Dim Length As Integer = pl.Length
        strTemp = pl

        While (k < Length)
            c = strTemp.ToCharArray(k, 1)(0)
            ' Subtracting 5 plus the position undoes Encrypt. For example, 'f' at position 0 gives
            ' 'a' and 'h' at position 1 gives 'b'.
            st = String.Concat(st, "", ChrW(AscW(c) - l - k))

            k = k + 1
        End While
        ' Drops the 22-character suffix that Encrypt appends, so the decoded text must be at least
        ' 22 characters long.
        st = st.Substring(0, st.Length - 22)
        Return st
    End Function

    Public Function Decrypt(ByVal pl As String)
        Dim st As String = ""
        Dim strTemp As String
        Dim c As Char
        Dim l As Integer = 5
        Dim k As Integer = 0
        ' The saved value is protected with the user's key; one saved before that is read as it is.
        Try
            pl = System.Text.Encoding.UTF8.GetString(System.Security.Cryptography.ProtectedData.Unprotect(Convert.FromBase64String(pl), Nothing, System.Security.Cryptography.DataProtectionScope.CurrentUser))
        Catch ex As SystemException
        End Try
        Dim Length As Integer = pl.Length
        strTemp = pl

        While (k < Length)
            ' Any exception while decoding a character makes the handler clear the password box
            ' and save the settings with that empty password. It then reloads the settings and
            ' returns an empty string, so callers get "" rather than partial text.
            Try
                c = strTemp.ToCharArray(k, 1)(0)
                st = String.Concat(st, "", ChrW(AscW(c) - l - k))

                k = k + 1
            Catch ex As SystemException
                TextBox2.Text = ""
                TextBox2.Focus()
                SaveGmailInfo()
                MessageBox.Show("Cant Save Password. Enter Password again and Sync without Saving it. ", "Password Save Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
                LoadGmailInfo()
                Label4.Text = "Cant Save Password.Enter Password and then sync"
                Label4.Update()
                Return ""
            End Try
        End While
        st = st.Substring(0, st.Length - 22)
        Return st
    End Function

    ''' <summary>
    ''' Appends " is the encrypted text" (22 characters) and shifts each character up by 5 plus its
    ''' index. It then protects the UTF-8 bytes for the current Windows user and returns them as
    ''' Base64. For example, "ab" becomes 24 characters starting with 'f' and 'h' before protection.
    ''' </summary>
    Public Function Encrypt(ByVal pl As String)
        Dim st As String = ""
        Dim strTemp As String
        Dim c As Char
        Dim l As Integer = 5
        Dim k As Integer = 0
        pl += " is the encrypted text"
        Dim Length As Integer = pl.Length
        strTemp = pl

        While (k < Length)
            c = strTemp.ToCharArray(k, 1)(0)
            ' The shift grows with the index, so the same letter encodes differently at each
            ' position.
            st = String.Concat(st, "", ChrW(AscW(c) + l + k))
            k = k + 1
        End While
        ' Only this Windows user's key can read the value back.
        Return Convert.ToBase64String(System.Security.Cryptography.ProtectedData.Protect(System.Text.Encoding.UTF8.GetBytes(st), Nothing, System.Security.Cryptography.DataProtectionScope.CurrentUser))
    End Function
    ''' <summary>
    ''' Builds a new document on every call and overwrites the previous file. Both passwords pass
    ''' through Encrypt, while the user names are stored as they are typed.
    ''' </summary>
    Sub SaveGmailInfo()
        Dim xmldoc As New System.Xml.XmlDocument
        Dim xmlnode As System.Xml.XmlNode
        Dim Gmailinfo As System.Xml.XmlElement
        Dim UserName As System.Xml.XmlElement
        Dim Password As System.Xml.XmlElement
        Dim UserName1 As System.Xml.XmlElement
        Dim Password1 As System.Xml.XmlElement
        xmlnode = xmldoc.CreateNode(Xml.XmlNodeType.XmlDeclaration, "", "")
        xmldoc.AppendChild(xmlnode)
        Gmailinfo = xmldoc.CreateElement("", "Gmailinfo", "")
        UserName = xmldoc.CreateElement("", "UserName", "")
        Password = xmldoc.CreateElement("", "Password", "")
        Dim UserNameText As System.Xml.XmlText = xmldoc.CreateTextNode(TextBox1.Text)
        Dim PasswordText As System.Xml.XmlText = xmldoc.CreateTextNode(Encrypt(TextBox2.Text))
        UserName1 = xmldoc.CreateElement("", "UserName1", "")
        Password1 = xmldoc.CreateElement("", "Password1", "")
        Dim UserName1Text As System.Xml.XmlText = xmldoc.CreateTextNode(TextBox8.Text)
        Dim Password1Text As System.Xml.XmlText = xmldoc.CreateTextNode(Encrypt(TextBox7.Text))
        ' The append order fixes the child positions that LoadGmailInfo reads by index.
        Gmailinfo.AppendChild(UserName)
        UserName.AppendChild(UserNameText)
        Gmailinfo.AppendChild(Password)
        Password.AppendChild(PasswordText)
        Gmailinfo.AppendChild(UserName1)
        UserName1.AppendChild(UserName1Text)
        Gmailinfo.AppendChild(Password1)
        Password1.AppendChild(Password1Text)
        xmldoc.AppendChild(Gmailinfo)
        xmldoc.Save(Application.UserAppDataPath + "\\GmailInfo.xml")
        cr = Nothing
    End Sub

    ''' <summary>
    ''' Reloading right after saving runs each password through Encrypt and then Decrypt, so the
    ''' text boxes show what the file now holds.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        SaveGmailInfo()
        SaveSchedinfo()
        MessageBox.Show("Settings Saved")
        LoadGmailInfo()
        LoadSchedinfo()
    End Sub

End Class
