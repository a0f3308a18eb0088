' Lists an Outlook session's contact folders in two combo boxes filled in step: one gets display
' names, the other each folder's EntryID and StoreID joined by a comma, with "All Contacts" first
' in both. Top-level stores and their direct subfolders are checked, and only contact folders are
' added. Errors on one folder are shown, logged and skipped. The name box widens to fit the
' longest label.
Imports Google.GData.Client
Imports Google.GData.Contacts
Imports Google.GData.Extensions
Imports Microsoft.Office.Interop
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label

    ''' <summary>
    ''' Late-bound and kept between calls, so later refreshes reuse one Outlook instance unless a
    ''' COM error forces a new one.
    ''' </summary>
    Dim app As Object
    Dim f As Feed(Of Google.Contacts.Contact)
    ''' <summary>
    ''' Declared without a return type, so it returns Object; both normal exits return 1, so the
    ''' value carries no outcome.
    ''' </summary>
    Function GetAllOutlookContactFolders(ByVal cdv As System.Windows.Forms.ComboBox, ByVal cdv1 As System.Windows.Forms.ComboBox)
        Dim fw As Drawing.Graphics
        Dim size As Drawing.SizeF
        Dim newWid As Integer
        Dim a As Integer = 0
        If app Is Nothing Then
            app = New Outlook.ApplicationClass
        End If

        cdv.Items.Clear()
        cdv1.Items.Clear()
        Dim oNS As Outlook.NameSpace
        Try
            oNS = app.GetNamespace("MAPI")
        Catch excbjh As System.Runtime.InteropServices.COMException
            ' A COM error is treated as a stale instance: it is replaced and the namespace is
            ' fetched once more, and a second failure propagates to the caller.
            app = New Outlook.ApplicationClass
            oNS = app.GetNamespace("MAPI")
        Catch exx As InvalidCastException
            MessageBox.Show("Use Browse Folder.Cant Fetch Default Folders")
            WriteErrorLog("Error Fetching Folder : " & exx.Message)
        End Try
        cdv.Items.Add("All Contacts")
        cdv1.Items.Add("All Contacts")
        ' Without a namespace only "All Contacts" is listed; folders are then browsed for.
        If oNS Is Nothing Then Return 1
        For Each fd As Outlook.MAPIFolder In oNS.Folders
            Try
                If fd.DefaultItemType = Outlook.OlItemType.olContactItem Then
                    ' The IDs are read first, so a folder whose IDs fail is added to neither list.
                    cdv1.Items.Add(fd.EntryID & "," & fd.StoreID)
                    cdv.Items.Add(fd.Name)
                    fw = cdv.CreateGraphics()
                    size = fw.MeasureString(fd.Name, cdv.Font)
                    fw.Dispose()
                    ' Single to Integer rounds, so a 123.6-pixel name gives 124; the box only ever
                    ' widens, never shrinks back.
                    newWid = size.Width
                    If cdv.Width < newWid Then
                        cdv.Width = newWid
                    End If
                End If
            Catch ex As System.Runtime.InteropServices.COMException
                MessageBox.Show("Unable to Load Default Outlook Folders. Use Browse Folder.")
                WriteErrorLog("Error Fetching Folder : " & fd.Name & " " & ex.Message)
            Catch exx As System.SystemException
                MessageBox.Show("Use Browse Folder.Cant Fetch Default Folders")
                WriteErrorLog("Error Fetching Folder : " & fd.Name & " " & exx.Message)
            End Try
            ' Only one level of nesting is scanned, and it runs even when the parent's own check
            ' failed.
            For Each subfolder As Outlook.MAPIFolder In fd.Folders
                Try

                    If subfolder.DefaultItemType = Outlook.OlItemType.olContactItem Then

                        cdv1.Items.Add(subfolder.EntryID & "," & subfolder.StoreID)
                        cdv.Items.Add(subfolder.Name & " in " & fd.Name)

                        fw = cdv.CreateGraphics()
                        size = fw.MeasureString(subfolder.Name & " in " & fd.Name, cdv.Font)
                        fw.Dispose()
                        ' Combined "in" labels get 10 extra pixels of margin, unlike top-level
                        ' names.
                        newWid = size.Width + 10
                        If cdv.Width < newWid Then
                            cdv.Width = newWid
                        End If
                    End If
                Catch ex As System.Runtime.InteropServices.COMException
                    MessageBox.Show("Use Browse Folder.Cant Fetch Default Folders")
                    WriteErrorLog("Error Fetching Folder : " & subfolder.Name & " " & ex.Message)
                Catch exx As System.SystemException
                    MessageBox.Show("Use Browse Folder.Cant Fetch Default Folders")
                    WriteErrorLog("Error Fetching Folder : " & subfolder.Name & " " & exx.Message)
                End Try
            Next
        Next
        Return 1
    End Function

End Class
