Imports System.Xml.Linq

Public Class OutlookTests

    ' A store "Personal Folders" with the contacts folder Contacts (holding the subfolder Clients) and
    ' the mail folder Inbox, and a second store whose top folder holds contacts.
    Public Shared Sub WriteStore()
        Dim store = <Outlook>
                        <Category>Friends</Category>
                        <Category>Work</Category>
                        <Folder Name="Personal Folders" Type="0" EntryID="P0" StoreID="S1">
                            <Folder Name="Contacts" Type="2" EntryID="P1" Default="true">
                                <Folder Name="Clients" Type="2" EntryID="P2"/>
                            </Folder>
                            <Folder Name="Inbox" Type="0" EntryID="P3"/>
                        </Folder>
                        <Folder Name="Shared Contacts" Type="2" EntryID="Q0" StoreID="S2"/>
                    </Outlook>
        ' The file goes where Reset pointed OUTLOOK_STORE, so the NameSpace that the next Start
        ' creates loads it. Reset must therefore come first.
        store.Save(Environment.GetEnvironmentVariable("OUTLOOK_STORE"))
    End Sub

    <Fact>
    Public Sub LoadDefaultFoldersListsTheContactFolders()
        Reset()
        WriteStore()
        Dim form = Start()
        Click(form.Button1)
        ' A folder is listed as "Name in Parent", and a store's top folder by its name alone. The
        ' mail folders drop out, and the subfolder Clients is not listed here.
        Assert.Equal({"All Contacts", "Contacts in Personal Folders", "Shared Contacts"}, form.ComboBox1.Items.Cast(Of String)())
        ' Each id is EntryID,StoreID, in the same order as the names in ComboBox1.
        Assert.Equal({"All Contacts", "P1,S1", "Q0,S2"}, form.ComboBox2.Items.Cast(Of String)())
        ' Index 1 is the default Contacts folder, P1 in store S1.
        Assert.Equal(1, form.ComboBox2.SelectedIndex)
    End Sub

    <Fact>
    Public Sub BrowseFolderAddsAContactFolderAndRefusesAMailFolder()
        Reset()
        WriteStore()
        Dim form = Start()
        ' PickFolder walks this path by folder names. Clients has no StoreID of its own and takes
        ' S1 from its store.
        Environment.SetEnvironmentVariable("OUTLOOK_PICKFOLDER", "Personal Folders/Contacts/Clients")
        Click(form.Button4)
        Assert.Equal("Clients in Contacts", form.ComboBox1.Text)
        Assert.Equal("P2,S1", form.ComboBox2.Text)

        Environment.SetEnvironmentVariable("OUTLOOK_PICKFOLDER", "Personal Folders/Inbox")
        ' Inbox has type 0, mail, so the form shows a message and keeps the earlier choice.
        Dim shown = Click(form.Button4)
        Assert.Contains(shown, Function(s) s.Contains("not a Contact Folder"))
        Assert.Equal("Clients in Contacts", form.ComboBox1.Text)
    End Sub

    <Fact>
    Public Sub ShowOutlookCategoriesListsThemInOrder()
        Reset()
        WriteStore()
        Dim form = Start()
        Click(form.Button10)
        ' The categories keep the order of the store file, after an empty first entry.
        Assert.Equal({"", "Friends", "Work"}, form.ComboBox3.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub AddToStartupWritesTheShortcutAndRemovesIt()
        Reset()
        Dim form = Start()
        Dim shortcut = Environment.GetFolderPath(Environment.SpecialFolder.Startup) & "\Contacts Sync.lnk"
        Click(form.Button7)
        Assert.True(IO.File.Exists(shortcut))
        Assert.Contains("TargetPath=" & Application.ExecutablePath, IO.File.ReadAllText(shortcut))
        Assert.Equal("Remove from Startup", form.Button7.Text)
        Click(form.Button7)
        Assert.False(IO.File.Exists(shortcut))
        Assert.Equal("Add to Startup", form.Button7.Text)
    End Sub

End Class
