' Runs when the form opens and closes: on load it reads stored settings, restores two saved folder
' choices, matches Timer1 to CheckBox1 and sets the window layout, and on close it ends the whole
' process. The saved-folder fields are read only after LoadGmailInfo and LoadSchedinfo have run.
' ComboBox1 drives ComboBox2 by index, so the two lists stay in step.
Imports Google.Contacts
Imports Google.GData.Client
Imports Google.GData.Contacts
Imports Google.GData.Extensions
Imports Microsoft.Win32
Imports System.Xml.XPath
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.IO.Path
Imports System.Threading
Imports System.Security

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Form1_Load sets GroupBox1 to this height after first setting it to 15.
    ''' </summary>
    Dim groupbox1_height As Integer
    Dim groupbox2_height, groupbox3_height, groupbox4_height, groupbox5_height, groupbox6_height, groupbox7_height, groupbox8_height, groupbox9_height As Integer
    ''' <summary>
    ''' A saved folder is restored only when both its name and its id are non-Nothing.
    ''' </summary>
    Dim savedFolder As String
    Dim savedFolderId As String
    Dim savedFolder2 As String
    Dim savedFolderId2 As String

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox

#Region "Events"

    Private Sub Form1_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The tray icon is disposed first because End stops the process at once, skipping normal
        ' cleanup.
        NotifyIcon1.Dispose()
        End
    End Sub
    Private Sub Form1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadGmailInfo()
        LoadSchedinfo()

        Try
            If Not savedFolder Is Nothing And Not savedFolderId Is Nothing Then
                ' IndexOf gives -1 for a name not in the list, which clears the selection; the
                ' catches below keep a bad saved value from stopping the load.
                ComboBox1.SelectedIndex = ComboBox1.Items.IndexOf(savedFolder)
            End If
            If Not savedFolder2 Is Nothing And Not savedFolderId2 Is Nothing Then
                ComboBox5.SelectedIndex = ComboBox5.Items.IndexOf(savedFolder2)
            End If
        Catch ex As Runtime.InteropServices.COMException
        Catch ex2 As NullReferenceException

        Catch ex3 As IndexOutOfRangeException

        End Try
        ' Checked ends False, and at least one change of Checked is raised whatever its starting
        ' state.
        CheckBox11.Checked = True
        CheckBox11.Checked = False
        LoadProxyInfo()
        CheckStartupShortcut()
        If CheckBox1.Checked = True Then
            Timer1.Enabled = True
        Else
            Timer1.Enabled = False
        End If


        GroupBox2.Width = 627
        GroupBox3.Width = GroupBox2.Width
        GroupBox4.Width = GroupBox2.Width
        TabControl1.Height = Label4.Top + 80
        Me.Height = 635
        Timer3.Enabled = True
        GroupBox1.Height = 15
        GroupBox1.Height = (groupbox1_height)


    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Keeps parallel lists aligned: for example, choosing the third entry in ComboBox1 selects
        ' the third entry in ComboBox2.
        ComboBox2.SelectedIndex = ComboBox1.SelectedIndex
    End Sub


    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged

    End Sub

#End Region

End Class
