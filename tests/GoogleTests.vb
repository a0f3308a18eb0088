Imports Google.Contacts
Imports Google.GData.Client
Imports Google.GData.Contacts

Public Class GoogleTests

    ''' <summary>A request to the stand-in service as the account that the code names.</summary>
    Public Shared Function Account(ByVal code As String) As ContactsRequest
        Dim p As New OAuth2Parameters With {.AccessCode = code}
        ' GetAccessToken fills the parameters' AccessToken, which the request settings then carry
        ' with every call.
        OAuthUtil.GetAccessToken(p)
        Return New ContactsRequest(New RequestSettings("tests", p))
    End Function

    Public Shared Sub SignIn(ByVal form As WindowsApplication1.Form1, ByVal code As String)
        form.TextBox9.Text = code
        ' Button34 signs in with the code pasted into TextBox9.
        Click(form.Button34)
    End Sub

    <Fact>
    Public Sub PastedCodeSignsIn()
        Reset()
        Dim form = Start()
        ' An empty code must fail, so the form's parameters keep no token.
        SignIn(form, "")
        Assert.True(String.IsNullOrEmpty(CType(Field(form, "oauthParameters"), OAuth2Parameters).AccessToken))
        Assert.Contains("failed", form.Label23.Text)

        SignIn(form, "ann@example.com")
        Assert.False(String.IsNullOrEmpty(CType(Field(form, "oauthParameters"), OAuth2Parameters).AccessToken))
        Assert.Contains("Signed in", form.Label23.Text)
    End Sub

    <Fact>
    Public Sub GetGroupsListsTheAccountsGroups()
        Reset()
        Dim cr = Account("ann@example.com")
        For Each title In {"Family", "Work"}
            ' The groups are created through the service for the same account before the form
            ' starts, so Button11 finds them once that account signs in.
            cr.Insert(New Uri(GroupsQuery.CreateGroupsUri("default")), New Group With {.Title = title})
        Next
        Dim form = Start()
        SignIn(form, "ann@example.com")
        ' Button11 has to select the group that savedGroup names after it fills the box, whose
        ' first entry is empty.
        SetField(form, "savedGroup", "Work")
        Click(form.Button11)
        Assert.Equal({"", "Family", "Work"}, form.ComboBox4.Items.Cast(Of String)())
        Assert.Equal("Work", form.ComboBox4.SelectedItem)
    End Sub

End Class
