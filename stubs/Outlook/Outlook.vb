' Stand-in for Microsoft Outlook, reached through Microsoft.Office.Interop.Outlook. Outlook is a host
' program that is not here; this assembly keeps its stores, folders, contact items and categories in
' one XML file: the setting OUTLOOK_STORE names it (unset: Outlook.xml in the user's application-data
' folder). A missing file is a fresh profile. OUTLOOK_PICKFOLDER ("Store/Folder/Subfolder") names the
' folder that PickFolder returns; unset, PickFolder returns Nothing, as a cancelled dialog does.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Xml.Linq

Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlItemType
        olMailItem = 0
        olContactItem = 2
    End Enum

    Public Enum OlDefaultFolders
        olFolderContacts = 10
    End Enum

    Public Class Application
        Private ReadOnly ns As New [NameSpace]

        Public Function GetNamespace(ByVal type As String) As [NameSpace]
            Return ns
        End Function

        ''' <summary>
        ''' This always returns a ContactItem, whatever type is asked for, unlike Outlook, where
        ''' olMailItem gives a MailItem.
        ''' </summary>
        Public Function CreateItem(ByVal type As OlItemType) As Object
            Return New ContactItem With {.Store = ns}
        End Function
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class [NameSpace]
        Private ReadOnly path As String
        ''' <summary>
        ''' Here, as in MAPIFolder, Folders is a zero-based List, unlike Outlook's Folders
        ''' collection, which counts from 1 and also takes a folder name.
        ''' </summary>
        Public ReadOnly Property Folders As New List(Of MAPIFolder)
        Public ReadOnly Property Categories As New Categories

        Friend Sub New()
            path = Environment.GetEnvironmentVariable("OUTLOOK_STORE")
            If String.IsNullOrEmpty(path) Then
                path = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Outlook.xml")
            End If
            If IO.File.Exists(path) Then
                Dim doc = XDocument.Load(path)
                For Each c In doc.Root.Elements("Category")
                    Categories.List.Add(New Category With {.Name = c.Value})
                Next
                For Each x In doc.Root.Elements("Folder")
                    Folders.Add(New MAPIFolder(Me, x, Me, CStr(x.Attribute("StoreID"))))
                Next
            Else
                Dim store As New MAPIFolder(Me, "Personal Folders", OlItemType.olMailItem, Me, NewId())
                Dim contacts As New MAPIFolder(Me, "Contacts", OlItemType.olContactItem, store, store.StoreID)
                contacts.IsDefault = True
                store.Folders.Add(contacts)
                Folders.Add(store)
            End If
        End Sub

        Friend Shared Function NewId() As String
            Return Guid.NewGuid().ToString("N").ToUpper()
        End Function

        Friend Sub Save()
            Dim root As New XElement("Outlook")
            For Each c In Categories.List
                root.Add(New XElement("Category", c.Name))
            Next
            For Each fd In Folders
                root.Add(fd.ToXml())
            Next
            root.Save(path)
        End Sub

        Private Iterator Function AllFolders(ByVal list As List(Of MAPIFolder)) As IEnumerable(Of MAPIFolder)
            For Each fd In list
                Yield fd
                For Each sub1 In AllFolders(fd.Folders)
                    Yield sub1
                Next
            Next
        End Function

        ''' <summary>
        ''' The type is ignored and the first folder marked Default is returned. First throws
        ''' InvalidOperationException if no folder is marked, while Outlook returns the folder of
        ''' the asked type.
        ''' </summary>
        Public Function GetDefaultFolder(ByVal type As OlDefaultFolders) As MAPIFolder
            Return AllFolders(Folders).First(Function(fd) fd.IsDefault)
        End Function

        Public Function GetFolderFromID(ByVal entryId As String, Optional ByVal storeId As String = Nothing) As MAPIFolder
            Dim found = AllFolders(Folders).FirstOrDefault(Function(fd) fd.EntryID = entryId AndAlso (storeId Is Nothing OrElse fd.StoreID = storeId))
            If found Is Nothing Then Throw New COMException("The operation failed. An object could not be found.")
            Return found
        End Function

        Public Function GetItemFromID(ByVal entryId As String) As Object
            For Each fd In AllFolders(Folders)
                Dim found = fd.Items.List.FirstOrDefault(Function(c) c.EntryID = entryId)
                If found IsNot Nothing Then Return found
            Next
            Throw New COMException("The operation failed. An object could not be found.")
        End Function

        Public Function PickFolder() As MAPIFolder
            Dim pick = Environment.GetEnvironmentVariable("OUTLOOK_PICKFOLDER")
            If String.IsNullOrEmpty(pick) Then Return Nothing
            Dim list = Folders
            Dim found As MAPIFolder = Nothing
            For Each part In pick.Split("/"c)
                found = list.First(Function(fd) fd.Name = part)
                list = found.Folders
            Next
            Return found
        End Function
    End Class

    Public Class Categories
        Friend ReadOnly List As New List(Of Category)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Object) As Category
            Get
                ' Only a number is taken here, while Outlook's Categories.Item also takes a
                ' category name, which CInt fails on.
                Return List(CInt(index) - 1)
            End Get
        End Property
    End Class

    Public Class Category
        Public Property Name As String
    End Class

    Public Class MAPIFolder
        Public Property Name As String
        Public Property EntryID As String
        Public Property StoreID As String
        Public Property DefaultItemType As OlItemType
        Public Property Parent As Object
        Public ReadOnly Property Folders As New List(Of MAPIFolder)
        Public ReadOnly Property Items As New Items
        Friend IsDefault As Boolean

        Friend Sub New(ByVal ns As [NameSpace], ByVal name As String, ByVal type As OlItemType, ByVal parent As Object, ByVal storeId As String)
            Me.Name = name
            DefaultItemType = type
            Me.Parent = parent
            Me.StoreID = storeId
            EntryID = [NameSpace].NewId()
        End Sub

        Friend Sub New(ByVal ns As [NameSpace], ByVal x As XElement, ByVal parent As Object, ByVal storeId As String)
            Me.New(ns, CStr(x.Attribute("Name")), CType(CInt(x.Attribute("Type")), OlItemType), parent, storeId)
            EntryID = CStr(x.Attribute("EntryID"))
            IsDefault = CStr(x.Attribute("Default")) = "true"
            For Each c In x.Elements("Contact")
                Dim item As New ContactItem With {.Store = ns, .Folder = Me}
                For Each a In c.Attributes()
                    ContactItem.Fields.First(Function(p) p.Name = a.Name.LocalName).SetValue(item, a.Value, Nothing)
                Next
                Items.List.Add(item)
            Next
            For Each sub1 In x.Elements("Folder")
                Folders.Add(New MAPIFolder(ns, sub1, Me, storeId))
            Next
        End Sub

        Friend Function ToXml() As XElement
            Dim x As New XElement("Folder", New XAttribute("Name", Name), New XAttribute("Type", CInt(DefaultItemType)), New XAttribute("EntryID", EntryID))
            If TypeOf Parent Is [NameSpace] Then x.Add(New XAttribute("StoreID", StoreID))
            If IsDefault Then x.Add(New XAttribute("Default", "true"))
            For Each c In Items.List
                Dim cx As New XElement("Contact")
                For Each p In ContactItem.Fields
                    Dim v = p.GetValue(c, Nothing)
                    If v IsNot Nothing Then cx.Add(New XAttribute(p.Name, v))
                Next
                x.Add(cx)
            Next
            For Each fd In Folders
                x.Add(fd.ToXml())
            Next
            Return x
        End Function
    End Class

    Public Class Items
        Friend ReadOnly List As New List(Of ContactItem)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Object) As Object
            Get
                ' Only a number is taken here, while Outlook's Items.Item also takes a string
                ' matched against the default property.
                Return List(CInt(index) - 1)
            End Get
        End Property

        ' A filter reads [Property] = 'value' or [Property] = "value", the quote doubled inside.
        Private Shared Function Matches(ByVal filter As String) As Func(Of ContactItem, Boolean)
            ' A single equality is the only condition parsed, while Outlook's filters also take <,
            ' >, <>, AND and OR.
            Dim m = Regex.Match(filter, "^\s*\[(\w+)\]\s*=\s*(['""])((?:(?!\2).|\2\2)*)\2\s*$")
            If Not m.Success Then Throw New COMException("Cannot parse condition. Error at """ & filter & """.")
            ' An unknown property name leaves prop as Nothing, and the stub fails with a
            ' NullReferenceException instead of Outlook's COM error.
            Dim prop = GetType(ContactItem).GetProperty(m.Groups(1).Value)
            Dim value = m.Groups(3).Value.Replace(m.Groups(2).Value & m.Groups(2).Value, m.Groups(2).Value)
            If prop.Name = "Categories" Then
                Return Function(c) c.Categories IsNot Nothing AndAlso c.Categories.Split(","c).Any(Function(s) s.Trim() = value)
            End If
            Return Function(c) CStr(prop.GetValue(c, Nothing)) = value
        End Function

        Public Function Find(ByVal filter As String) As Object
            Return List.FirstOrDefault(Matches(filter))
        End Function

        Public Function Restrict(ByVal filter As String) As Items
            Dim result As New Items
            result.List.AddRange(List.Where(Matches(filter)))
            Return result
        End Function
    End Class

    Public Class ContactItem
        Friend Store As [NameSpace]
        Friend Folder As MAPIFolder

        Public Property EntryID As String
        Public Property FullName As String
        Public Property FirstName As String
        Public Property MiddleName As String
        Public Property LastName As String
        Public Property Title As String
        Public Property Suffix As String
        Public Property JobTitle As String
        Public Property CompanyName As String
        Public Property Body As String
        Public Property WebPage As String
        Public Property Categories As String
        Public Property FileAs As String
        Public Property Email1Address As String
        Public Property Email2Address As String
        Public Property Email3Address As String
        Public Property HomeAddress As String
        Public Property HomeAddressStreet As String
        Public Property HomeAddressCity As String
        Public Property HomeAddressPostalCode As String
        Public Property HomeAddressPostOfficeBox As String
        Public Property HomeAddressState As String
        Public Property HomeAddressCountry As String
        Public Property BusinessAddress As String
        Public Property BusinessAddressStreet As String
        Public Property BusinessAddressCity As String
        Public Property BusinessAddressPostalCode As String
        Public Property BusinessAddressPostOfficeBox As String
        Public Property BusinessAddressState As String
        Public Property BusinessAddressCountry As String
        Public Property MobileTelephoneNumber As String
        Public Property HomeTelephoneNumber As String
        Public Property Home2TelephoneNumber As String
        Public Property BusinessTelephoneNumber As String
        Public Property Business2TelephoneNumber As String
        Public Property BusinessFaxNumber As String
        Public Property HomeFaxNumber As String
        ' The picture's bytes, base64, kept with the item.
        Friend Property Picture As String
        Friend Shared ReadOnly Fields As System.Reflection.PropertyInfo() = GetType(ContactItem).GetProperties(System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)

        Public Sub AddPicture(ByVal path As String)
            Picture = Convert.ToBase64String(IO.File.ReadAllBytes(path))
        End Sub

        Public Sub Save()
            If EntryID Is Nothing Then EntryID = [NameSpace].NewId()
            If Folder Is Nothing Then
                Folder = Store.GetDefaultFolder(OlDefaultFolders.olFolderContacts)
                Folder.Items.List.Add(Me)
            End If
            Store.Save()
        End Sub

        ''' <summary>
        ''' The same object comes back with its EntryID kept, while Outlook returns the moved item
        ''' and gives it a new EntryID when it moves to another store.
        ''' </summary>
        Public Function Move(ByVal destination As MAPIFolder) As Object
            If Folder IsNot Nothing Then Folder.Items.List.Remove(Me)
            Folder = destination
            destination.Items.List.Add(Me)
            Store.Save()
            Return Me
        End Function
    End Class

End Namespace
