' Replacement for the Google GData .NET client (Google.GData.Client, .Extensions, .Contacts and
' Google.Contacts), which no registry here serves, and for the contacts service it spoke to, which is
' gone: the members the program calls, keeping each account's contacts, groups and photos in one XML
' file in the folder that the setting GDATA_STORE names (unset: GData in the user's application-data
' folder). The Google sign-in (OAuth) is a plain stand-in: any non-empty code is accepted and names
' the account whose store is used; an empty code, or a request without a token, fails.
Imports System.Net
Imports Google.GData.Client
Imports System.Xml.Linq
Imports System.Xml.Serialization

Namespace Google.GData.Client

    Public Class AtomUri
        Private ReadOnly text As String

        Public Sub New(ByVal text As String)
            Me.text = text
        End Sub

        Public Overrides Function ToString() As String
            Return text
        End Function
    End Class

    Public Class AtomEntry
        Public Property SelfUri As AtomUri
    End Class

    Public Class Entry
        Public Property Id As String
        Public Property Content As String
        <XmlIgnore> Public Property BatchData As GDataBatchEntryData
    End Class

    Public Class Feed(Of T)
        Public ReadOnly Property Entries As List(Of T)

        Friend Sub New(ByVal entries As List(Of T))
            Me.Entries = entries
        End Sub

        Public ReadOnly Property TotalResults As Integer
            Get
                ' TotalResults here is only the count of entries held in this feed, while in the
                ' library it is the total the server reports, which can be larger than one page of
                ' entries.
                Return Entries.Count
            End Get
        End Property
    End Class

    Public Class FeedQuery
        ''' <summary>
        ''' The URI is ignored in this stub. The library's FeedQuery keeps it as the address the
        ''' query is sent to.
        ''' </summary>
        Public Sub New(ByVal uri As String)
        End Sub
    End Class

    Public Class ExtensionCollection(Of T)
        Inherits List(Of T)
    End Class

    Public Enum GDataBatchOperationType
        insert
        update
        delete
        query
    End Enum

    Public Class GDataBatchStatus
        Public Property Code As Integer
    End Class

    Public Class GDataBatchEntryData
        Public Property Status As GDataBatchStatus

        ''' <summary>
        ''' Both arguments are ignored here, so the batch data carries no Id or Type. The library's
        ''' GDataBatchEntryData stores them for the batch request.
        ''' </summary>
        Public Sub New(ByVal id As String, ByVal type As GDataBatchOperationType)
        End Sub
    End Class

    Public Class GDataRequestException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class InvalidCredentialsException
        Inherits Exception
    End Class

    Public Class CaptchaRequiredException
        Inherits Exception
    End Class

    Public Class OAuth2Parameters
        Public Property ClientId As String
        Public Property ClientSecret As String
        Public Property RedirectUri As String
        Public Property Scope As String
        Public Property AccessCode As String
        Public Property AccessToken As String
        Public Property RefreshToken As String
    End Class

    Public Class OAuthUtil
        Friend Const TokenPrefix As String = "stand-in-token/"

        Public Shared Function CreateOAuth2AuthorizationUrl(ByVal p As OAuth2Parameters) As String
            Return "https://accounts.google.com/o/oauth2/auth?client_id=" & Uri.EscapeDataString(If(p.ClientId, "")) &
                "&redirect_uri=" & Uri.EscapeDataString(If(p.RedirectUri, "")) & "&scope=" & Uri.EscapeDataString(If(p.Scope, "")) &
                "&response_type=code&access_type=offline"
        End Function

        ' The stand-in accepts any non-empty code; the code names the account.
        Public Shared Sub GetAccessToken(ByVal p As OAuth2Parameters)
            If String.IsNullOrEmpty(p.AccessCode) Then Throw New WebException("The remote server returned an error: (400) Bad Request.")
            p.AccessToken = TokenPrefix & p.AccessCode
            p.RefreshToken = TokenPrefix & p.AccessCode
        End Sub
    End Class

    Public Class RequestSettings
        Friend ReadOnly Parameters As OAuth2Parameters
        ''' <summary>
        ''' PageSize and AutoPaging have no effect in this stub: a feed holds every matching stored
        ''' entry in one list. In the library, results come in pages, and AutoPaging fetches later
        ''' pages during enumeration.
        ''' </summary>
        Public Property PageSize As Integer
        Public Property AutoPaging As Boolean

        Public Sub New(ByVal applicationName As String, ByVal parameters As OAuth2Parameters)
            ' applicationName is dropped here, while the library sends it with its requests.
            Me.Parameters = parameters
        End Sub
    End Class

End Namespace

Namespace Google.GData.Extensions

    Public Class SimpleElement
        Public Property Value As String
    End Class

    Public Class LinkAttributesElement
        Inherits SimpleElement
        Public Property Rel As String
    End Class

    Public Class PhoneNumber
        Inherits LinkAttributesElement
    End Class

    Public Class EMail
        Public Property Address As String
        Public Property Rel As String

        Public Sub New()
        End Sub

        Public Sub New(ByVal address As String)
            Me.Address = address
        End Sub
    End Class

    Public Class StructuredPostalAddress
        Public Property Street As String
        Public Property City As String
        Public Property Postcode As String
        Public Property Pobox As String
        Public Property Region As String
        Public Property Country As String
        Public Property Housename As String
        Public Property FormattedAddress As String
        Public Property Rel As String
    End Class

    Public Class Organization
        Public Property Title As String
        Public Property Name As String
        Public Property Label As String
        Public Property Rel As String
    End Class

    Public Class Name
        Public Property FullName As String
        Public Property GivenName As String
        Public Property AdditionalName As String
        Public Property FamilyName As String
        Public Property NamePrefix As String
        Public Property NameSuffix As String
    End Class

    Public Class ContactsRelationships
        Public Const IsHome As String = "http://schemas.google.com/g/2005#home"
        Public Const IsWork As String = "http://schemas.google.com/g/2005#work"
    End Class

    Public Class [When]
        Public Property StartTime As DateTime
    End Class

End Namespace

Namespace Google.GData.Contacts

    Public Class GroupMembership
        Public Property HRef As String
    End Class

    Public Class ContactsLink
        Inherits Google.GData.Extensions.LinkAttributesElement
        Public Property Href As String
    End Class

    Public Class Website
        Inherits ContactsLink
    End Class

    Public Class [Event]
        Public Property Relation As String
        Public Property [When] As Google.GData.Extensions.When
    End Class

    Public Class Relation
        Public Property Rel As String
        Public Property Value As String
    End Class

    Public Class ContactEntry
        Public ReadOnly Property Websites As New Google.GData.Client.ExtensionCollection(Of Website)
        Public Property Birthday As String
        Public ReadOnly Property Events As New Google.GData.Client.ExtensionCollection(Of [Event])
        Public ReadOnly Property Relations As New Google.GData.Client.ExtensionCollection(Of Relation)
        Public ReadOnly Property Organizations As New Google.GData.Client.ExtensionCollection(Of Google.GData.Extensions.Organization)
    End Class

    Public Class GroupEntry
        Inherits Google.GData.Client.AtomEntry
    End Class

    Public Class ContactsQuery
        Inherits Google.GData.Client.FeedQuery
        Public Property Group As String

        Public Sub New(ByVal uri As String)
            MyBase.New(uri)
        End Sub

        Public Shared Function CreateContactsUri(ByVal user As String) As String
            Return "https://www.google.com/m8/feeds/contacts/" & user & "/full"
        End Function
    End Class

    Public Class GroupsQuery
        Public Shared Function CreateGroupsUri(ByVal user As String) As String
            Return "https://www.google.com/m8/feeds/groups/" & user & "/full"
        End Function
    End Class

End Namespace

Namespace Google.Contacts

    Public Class Contact
        Inherits Entry
        Public Property Name As New Google.GData.Extensions.Name
        Public ReadOnly Property Emails As New ExtensionCollection(Of Google.GData.Extensions.EMail)
        Public ReadOnly Property Phonenumbers As New ExtensionCollection(Of Google.GData.Extensions.PhoneNumber)
        Public ReadOnly Property PostalAddresses As New ExtensionCollection(Of Google.GData.Extensions.StructuredPostalAddress)
        Public ReadOnly Property GroupMembership As New ExtensionCollection(Of Google.GData.Contacts.GroupMembership)
        Public Property ContactEntry As New Google.GData.Contacts.ContactEntry

        <XmlIgnore> Public ReadOnly Property Organizations As ExtensionCollection(Of Google.GData.Extensions.Organization)
            Get
                Return ContactEntry.Organizations
            End Get
        End Property
    End Class

    Public Class Group
        Public Property Id As String
        Public Property Title As String

        Public ReadOnly Property GroupEntry As Google.GData.Contacts.GroupEntry
            Get
                Return New Google.GData.Contacts.GroupEntry With {.SelfUri = New AtomUri(Id.Replace("http:", "https:").Replace("/base/", "/full/"))}
            End Get
        End Property
    End Class

    ' One account's contacts, groups and photos, read from and written back to its XML file.
    Friend Class AccountStore
        Private Shared ReadOnly ContactXml As New XmlSerializer(GetType(Contact))
        Private Shared ReadOnly GroupXml As New XmlSerializer(GetType(Group))
        Private ReadOnly account As String
        Private ReadOnly path As String
        Private nextId As Integer
        Friend ReadOnly Contacts As New List(Of Contact)
        Friend ReadOnly Groups As New List(Of Group)
        Friend ReadOnly Photos As New Dictionary(Of String, String)

        Friend Sub New(ByVal account As String)
            Me.account = Uri.EscapeDataString(account)
            Dim folder = Environment.GetEnvironmentVariable("GDATA_STORE")
            If String.IsNullOrEmpty(folder) Then folder = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "GData")
            IO.Directory.CreateDirectory(folder)
            path = IO.Path.Combine(folder, String.Join("_", account.Split(IO.Path.GetInvalidFileNameChars())) & ".xml")
            If Not IO.File.Exists(path) Then Return
            Dim root = XElement.Load(path)
            nextId = CInt(root.Attribute("NextId"))
            For Each x In root.Elements("Group")
                Groups.Add(CType(GroupXml.Deserialize(x.CreateReader()), Group))
            Next
            For Each x In root.Elements("Contact")
                Contacts.Add(CType(ContactXml.Deserialize(x.CreateReader()), Contact))
            Next
            For Each x In root.Elements("Photo")
                Photos(CStr(x.Attribute("Id"))) = x.Value
            Next
        End Sub

        Friend Sub Save()
            Dim root As New XElement("Account", New XAttribute("NextId", nextId))
            For Each g In Groups
                root.Add(ToXml(GroupXml, g))
            Next
            For Each c In Contacts
                root.Add(ToXml(ContactXml, c))
            Next
            For Each p In Photos
                root.Add(New XElement("Photo", New XAttribute("Id", p.Key), p.Value))
            Next
            root.Save(path)
        End Sub

        Private Shared Function ToXml(ByVal serializer As XmlSerializer, ByVal entry As Object) As XElement
            Dim doc As New XDocument
            Using w = doc.CreateWriter()
                serializer.Serialize(w, entry)
            End Using
            Return doc.Root
        End Function

        ' A group membership written with the group's self URI (https, /full/) is kept as its Id.
        Friend Shared Function GroupId(ByVal href As String) As String
            Return href.Replace("https:", "http:").Replace("/full/", "/base/")
        End Function

        Friend Sub Add(ByVal entry As Object)
            nextId += 1
            If TypeOf entry Is Group Then
                entry.Id = "http://www.google.com/m8/feeds/groups/" & account & "/base/" & nextId
                Groups.Add(entry)
            Else
                entry.Id = "http://www.google.com/m8/feeds/contacts/" & account & "/base/" & nextId
                Put(entry)
            End If
        End Sub

        Friend Sub Put(ByVal entry As Contact)
            For Each m In entry.GroupMembership
                m.HRef = GroupId(m.HRef)
            Next
            Dim i = Contacts.FindIndex(Function(c) c.Id = entry.Id)
            If i < 0 Then Contacts.Add(entry) Else Contacts(i) = entry
        End Sub

        Friend Function Find(ByVal entry As Contact) As Contact
            Dim found = Contacts.Find(Function(c) c.Id = entry.Id)
            If found Is Nothing Then Throw New GDataRequestException("Execution of request failed: 404 Not Found")
            Return found
        End Function
    End Class

    Public Class ContactsRequest
        Private ReadOnly settings As RequestSettings
        ''' <summary>
        ''' Proxy is never read in this stub, so setting it changes nothing. In the library,
        ''' requests go through the given proxy.
        ''' </summary>
        Public Property Proxy As IWebProxy

        Public Sub New(ByVal settings As RequestSettings)
            Me.settings = settings
        End Sub

        Private Function Open() As AccountStore
            Dim p = settings.Parameters
            If p Is Nothing OrElse String.IsNullOrEmpty(p.AccessToken) Then Throw New GDataRequestException("Execution of request failed: 401 Unauthorized")
            Return New AccountStore(p.AccessToken.Substring(OAuthUtil.TokenPrefix.Length))
        End Function

        Public Function GetContacts() As Feed(Of Contact)
            Return New Feed(Of Contact)(Open().Contacts)
        End Function

        Public Function [Get](Of T)(ByVal q As FeedQuery) As Feed(Of T)
            Dim list As IEnumerable(Of Contact) = Open().Contacts
            Dim group = TryCast(q, Google.GData.Contacts.ContactsQuery)?.Group
            If group IsNot Nothing Then
                list = list.Where(Function(c) c.GroupMembership.Any(Function(m) m.HRef = AccountStore.GroupId(group)))
            End If
            Return New Feed(Of T)(list.Cast(Of T)().ToList())
        End Function

        Public Function GetGroups() As Feed(Of Group)
            Return New Feed(Of Group)(Open().Groups)
        End Function

        Public Function Insert(Of T)(ByVal feedUri As Uri, ByVal entry As T) As T
            ' feedUri is not used. Only the entry's type decides whether it is stored as a group
            ' or a contact, whereas the library posts the entry to that URI.
            Dim s = Open()
            s.Add(entry)
            s.Save()
            Return entry
        End Function

        Public Function Update(Of T)(ByVal entry As T) As T
            Dim s = Open()
            s.Find(CObj(entry))
            s.Put(CObj(entry))
            s.Save()
            Return entry
        End Function

        Public Sub SetPhoto(ByVal entry As Contact, ByVal photo As IO.Stream)
            Dim s = Open()
            Dim bytes As New IO.MemoryStream
            photo.CopyTo(bytes)
            s.Photos(s.Find(entry).Id) = Convert.ToBase64String(bytes.ToArray())
            s.Save()
        End Sub

        ' Each entry is inserted and its BatchData gets the status 201 (Created).
        Public Function Batch(Of T As Entry)(ByVal entries As List(Of T), ByVal feed As Feed(Of T), ByVal operation As GDataBatchOperationType) As Feed(Of T)
            Dim s = Open()
            ' operation is never checked: update, delete and query entries are also inserted under
            ' fresh Ids. The library carries out the requested operation for each entry.
            For Each e In entries
                s.Add(e)
                e.BatchData = New GDataBatchEntryData(e.Id, operation) With {.Status = New GDataBatchStatus With {.Code = 201}}
            Next
            s.Save()
            Return New Feed(Of T)(entries)
        End Function
    End Class

End Namespace
