Imports System.Data.OleDb
Imports Microsoft.Office.Interop.Outlook
Imports System
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports Google.GData.Client
Imports Google.GData.Contacts
Imports Google.GData.Extensions
Imports Google.Contacts

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Dim cnt_Tote As Integer
    Dim gmailFirstEmails(9999) As String
    Dim gmailSecondEmails(9999) As String
    Dim gmailThirdEmails(9999) As String

    ''' <summary>
    ''' Creates a new contact in the signed-in user's online address book unless one of its three
    ''' emails is already listed in gmailFirstEmails, gmailSecondEmails or gmailThirdEmails. Every
    ''' field is trimmed first, and only non-empty values are sent.
    ''' </summary>
    Public Sub SyncGmailBlankSPL(ByVal Email1 As String, ByVal Email2 As String, ByVal Email3 As String, ByVal HomeAddress As String, ByVal HomeAddressStreet As String, ByVal HomeAddressCity As String, ByVal HomeAddressPostalCode As String, ByVal HomeAddressPostOfficeBox As String, ByVal HomeAddressState As String, ByVal HomeAddressCountry As String, ByVal BusinessAddress As String, ByVal BusinessAddressStreet As String, ByVal BusinessAddressCity As String, ByVal BusinessAddressPostalCode As String, ByVal BusinessAddressPostOfficeBox As String, ByVal BusinessAddressState As String, ByVal BusinessAddressCountry As String, ByVal MobileNumber As String, ByVal Home1Telephone As String, ByVal Home2Telephone As String, ByVal Business1Telephone As String, ByVal Business2Telephone As String, ByVal HomeFax As String, ByVal BusinessFax As String, ByVal webpage As String, ByVal jobti As String, ByVal comp As String, ByVal notes As String, ByVal Grpc As String, ByVal Pht As String)
        Email1 = TrimSp(Email1)
        Email2 = TrimSp(Email2)
        Email3 = TrimSp(Email3)
        HomeAddress = TrimSp(HomeAddress)
        HomeAddressStreet = TrimSp(HomeAddressStreet)
        HomeAddressCity = TrimSp(HomeAddressCity)
        HomeAddressPostalCode = TrimSp(HomeAddressPostalCode)
        HomeAddressPostOfficeBox = TrimSp(HomeAddressPostOfficeBox)
        HomeAddressState = TrimSp(HomeAddressState)
        HomeAddressCountry = TrimSp(HomeAddressCountry)
        BusinessAddress = TrimSp(BusinessAddress)
        BusinessAddressStreet = TrimSp(BusinessAddressStreet)
        BusinessAddressCity = TrimSp(BusinessAddressCity)
        BusinessAddressPostalCode = TrimSp(BusinessAddressPostalCode)
        BusinessAddressPostOfficeBox = TrimSp(BusinessAddressPostOfficeBox)
        BusinessAddressState = TrimSp(BusinessAddressState)
        BusinessAddressCountry = TrimSp(BusinessAddressCountry)
        MobileNumber = TrimSp(MobileNumber)
        Home1Telephone = TrimSp(Home1Telephone)
        Home2Telephone = TrimSp(Home2Telephone)
        Business1Telephone = TrimSp(Business1Telephone)
        Business2Telephone = TrimSp(Business2Telephone)
        HomeFax = TrimSp(HomeFax)
        BusinessFax = TrimSp(BusinessFax)
        webpage = TrimSp(webpage)
        jobti = TrimSp(jobti)
        comp = TrimSp(comp)
        notes = TrimSp(notes)
        Grpc = TrimSp(Grpc)
        Pht = TrimSp(Pht)

        Dim ecnte As Google.Contacts.Contact
        Dim Conxists As Boolean = False
        ' And binds tighter than Or, so this reads as (all three empty) Or (all three Nothing). In
        ' Visual Basic a Nothing string compares equal to "", so the first clause already covers a
        ' mix of null and empty emails.
        If Email1 = "" And Email2 = "" And Email3 = "" Or Email1 Is Nothing And Email2 Is Nothing And Email3 Is Nothing Then
            WriteErrorLog("Contact Failed due to no name and email in Outlook.")
            Exit Sub
        End If
        Dim IndexListMatch As Integer
        If Email1 <> "" And Not Email1 Is Nothing Then
            ' gmailContacts is read at the position found in gmailFirstEmails, gmailSecondEmails or
            ' gmailThirdEmails, so each of those arrays must line up with gmailContacts entry for
            ' entry. Array.IndexOf returns -1 when the email is absent, and it throws if the array
            ' itself is Nothing, which here happens outside any Try.
            IndexListMatch = Array.IndexOf(gmailFirstEmails, Email1)
            If IndexListMatch > 0 Then
                Conxists = True
                ' A later match overwrites ecnte. Only Conxists decides the outcome: any single
                ' matching email means the contact is not inserted.
                ecnte = gmailContacts(IndexListMatch)
            End If
        End If
        If Email2 <> "" And Not Email2 Is Nothing Then
            IndexListMatch = Array.IndexOf(gmailSecondEmails, Email2)
            If IndexListMatch > 0 Then
                Conxists = True
                ecnte = gmailContacts(IndexListMatch)
            End If
        End If
        If Email3 <> "" And Not Email3 Is Nothing Then
            IndexListMatch = Array.IndexOf(gmailThirdEmails, Email3)
            If IndexListMatch > 0 Then
                Conxists = True
                ecnte = gmailContacts(IndexListMatch)
            End If
        End If
        Try
        Catch ex As SystemException
            If Email1 <> "" And Not Email1 Is Nothing Then
                WriteErrorLog(ex.Message & " at the Contact " & Email1)
            End If
            If Email2 <> "" And Not Email2 Is Nothing Then
                WriteErrorLog(ex.Message & " at the Contact " & Email2)
            End If
            If Email3 <> "" And Not Email3 Is Nothing Then
                WriteErrorLog(ex.Message & " at the Contact " & Email3)
            End If
        End Try
        Try
            If Conxists = False Then
                ' cnt_Tote counts every contact that had no email match, whether or not it is
                ' later sent.
                cnt_Tote += 1
                Dim newc As New Google.Contacts.Contact
                Dim targetc As Google.Contacts.Contact

                Dim feedUri As Uri
                Dim SinfoExists As Integer = 0
                If Not notes Is Nothing And notes <> "" Then
                    newc.Content = notes
                    SinfoExists = 1
                End If
                Dim org As New Google.GData.Extensions.Organization()
                Dim orgField As Integer = 0
                If Not jobti Is Nothing And jobti <> "" Then
                    org.Title = jobti
                    orgField = 1
                End If
                If Not comp Is Nothing And comp <> "" Then
                    org.Name = comp
                    org.Label = comp
                    orgField = 1
                End If
                If orgField = 1 Then
                    ' comp = Nothing is the same test as comp = "" in Visual Basic. When there is
                    ' no company, the job title becomes the label so the organization entry still
                    ' has one.
                    If comp = "" Or comp = Nothing Then
                        If jobti <> "" And Not jobti Is Nothing Then
                            org.Label = jobti
                        End If
                    End If
                    newc.Organizations.Add(org)
                    SinfoExists = 1
                End If

                If Email1 <> "" And Not Email1 Is Nothing Then
                    Dim email As New Google.GData.Extensions.EMail(Email1)
                    ' Email1 is tagged as home, while Email2 and Email3 are both tagged as work.
                    email.Rel = "http://schemas.google.com/g/2005#home"
                    newc.Emails.Add(email)
                    SinfoExists = 1
                End If
                If Email2 <> "" And Not Email2 Is Nothing Then
                    Dim emailItem2 As New Google.GData.Extensions.EMail(Email2)
                    emailItem2.Rel = "http://schemas.google.com/g/2005#work"
                    newc.Emails.Add(emailItem2)
                    SinfoExists = 1
                End If
                If Email3 <> "" And Not Email3 Is Nothing Then
                    Dim emailItem3 As New Google.GData.Extensions.EMail(Email3)
                    emailItem3.Rel = "http://schemas.google.com/g/2005#work"
                    newc.Emails.Add(emailItem3)
                    SinfoExists = 1
                End If

                If webpage <> "" And Not webpage Is Nothing Then
                    Dim w As New Google.GData.Contacts.Website()
                    w.Href = webpage
                    ' This rel is a plain word rather than a schema URI like the other fields use.
                    w.Rel = "home-page"
                    newc.ContactEntry.Websites.Add(w)
                    SinfoExists = 1
                End If

                Dim postalAddress As New Google.GData.Extensions.StructuredPostalAddress()
                Dim hmpostalAddress As New Google.GData.Extensions.StructuredPostalAddress()
                Dim homexistsfound As Integer = 0
                Dim busexistsfound As Integer = 0
                ' The home address is added only if at least one of its parts is non-empty. The
                ' full HomeAddress string is not used to build it.
                If Not HomeAddressStreet Is Nothing And HomeAddressStreet <> "" Then
                    hmpostalAddress.Street = HomeAddressStreet
                    homexistsfound = 1
                End If
                If Not HomeAddressCity Is Nothing And HomeAddressCity <> "" Then
                    hmpostalAddress.City = HomeAddressCity
                    homexistsfound = 1
                End If
                If Not HomeAddressPostalCode Is Nothing And HomeAddressPostalCode <> "" Then
                    hmpostalAddress.Postcode = HomeAddressPostalCode
                    homexistsfound = 1
                End If
                If Not HomeAddressPostOfficeBox Is Nothing And HomeAddressPostOfficeBox <> "" Then
                    hmpostalAddress.Pobox = HomeAddressPostOfficeBox
                    homexistsfound = 1
                End If
                If Not HomeAddressState Is Nothing And HomeAddressState <> "" Then
                    hmpostalAddress.Region = HomeAddressState
                    homexistsfound = 1
                End If
                If Not HomeAddressCountry Is Nothing And HomeAddressCountry <> "" Then
                    hmpostalAddress.Country = HomeAddressCountry
                    homexistsfound = 1
                End If
                If homexistsfound = 1 Then
                    hmpostalAddress.Rel = "http://schemas.google.com/g/2005#home"
                    newc.PostalAddresses.Add(hmpostalAddress)
                    SinfoExists = 1
                End If

                ' The business address follows the same rule as the home one: it is added only if
                ' at least one of its parts is set.
                If Not BusinessAddressStreet Is Nothing And BusinessAddressStreet <> "" Then
                    postalAddress.Street = BusinessAddressStreet
                    busexistsfound = 1
                End If
                If Not BusinessAddressCity Is Nothing And BusinessAddressCity <> "" Then
                    postalAddress.City = BusinessAddressCity
                    busexistsfound = 1
                End If
                If Not BusinessAddressPostalCode Is Nothing And BusinessAddressPostalCode <> "" Then
                    postalAddress.Postcode = BusinessAddressPostalCode
                    busexistsfound = 1
                End If
                If Not BusinessAddressPostOfficeBox Is Nothing And BusinessAddressPostOfficeBox <> "" Then
                    postalAddress.Pobox = BusinessAddressPostOfficeBox
                    busexistsfound = 1
                End If
                If Not BusinessAddressState Is Nothing And BusinessAddressState <> "" Then
                    postalAddress.Region = BusinessAddressState
                    busexistsfound = 1
                End If
                If Not BusinessAddressCountry Is Nothing And BusinessAddressCountry <> "" Then
                    postalAddress.Country = BusinessAddressCountry
                    busexistsfound = 1
                End If
                If busexistsfound = 1 Then
                    postalAddress.Rel = "http://schemas.google.com/g/2005#work"
                    newc.PostalAddresses.Add(postalAddress)
                    SinfoExists = 1
                End If

                If MobileNumber <> "" And Not MobileNumber Is Nothing Then
                    Dim p2 As New Google.GData.Extensions.PhoneNumber()
                    p2.Value = MobileNumber
                    p2.Rel = "http://schemas.google.com/g/2005#mobile"
                    newc.Phonenumbers.Add(p2)
                    SinfoExists = 1
                End If
                If Home1Telephone <> "" And Not Home1Telephone Is Nothing Then
                    Dim p3 As New Google.GData.Extensions.PhoneNumber()
                    p3.Value = Home1Telephone
                    p3.Rel = "http://schemas.google.com/g/2005#home"
                    newc.Phonenumbers.Add(p3)
                    SinfoExists = 1
                End If
                If Home2Telephone <> "" And Not Home2Telephone Is Nothing Then
                    Dim p4 As New Google.GData.Extensions.PhoneNumber()
                    p4.Value = Home2Telephone
                    p4.Rel = "http://schemas.google.com/g/2005#home"
                    newc.Phonenumbers.Add(p4)
                    SinfoExists = 1
                End If

                If Business1Telephone <> "" And Not Business1Telephone Is Nothing Then
                    Dim p5 As New Google.GData.Extensions.PhoneNumber()
                    p5.Value = Business1Telephone
                    p5.Rel = "http://schemas.google.com/g/2005#work"
                    newc.Phonenumbers.Add(p5)
                    SinfoExists = 1
                End If
                If Business2Telephone <> "" And Not Business2Telephone Is Nothing Then
                    Dim p6 As New Google.GData.Extensions.PhoneNumber()
                    p6.Value = Business2Telephone
                    p6.Rel = "http://schemas.google.com/g/2005#work"
                    newc.Phonenumbers.Add(p6)
                    SinfoExists = 1
                End If


                If BusinessFax <> "" And Not BusinessFax Is Nothing Then
                    Dim p8 As New Google.GData.Extensions.PhoneNumber()
                    p8.Value = BusinessFax
                    p8.Rel = "http://schemas.google.com/g/2005#work_fax"
                    newc.Phonenumbers.Add(p8)
                    SinfoExists = 1
                End If

                If HomeFax <> "" And Not HomeFax Is Nothing Then
                    Dim p7 As New Google.GData.Extensions.PhoneNumber()
                    p7.Value = HomeFax
                    p7.Rel = "http://schemas.google.com/g/2005#home_fax"
                    newc.Phonenumbers.Add(p7)
                    SinfoExists = 1
                End If
                ' "default" selects the contacts feed of the account that cr is authenticated as.
                feedUri = New Uri(Google.GData.Contacts.ContactsQuery.CreateContactsUri("default"))
                ' The insert runs only when at least one field was filled in. An entry with
                ' nothing to send is skipped silently, but cnt_Tote has already counted it.
                If SinfoExists = 1 Then
                    Try
                        ' A WebException on the first insert triggers exactly one retry with the
                        ' same entry; if the retry also throws, the exception reaches the outer
                        ' Catch and the contact is logged as failed.
                        targetc = cr.Insert(feedUri, newc)
                    Catch ex As System.Net.WebException
                        targetc = cr.Insert(feedUri, newc)
                    End Try
                    ' CNT_OK counts the contact as soon as the insert succeeds. A later photo
                    ' failure is still logged, but the contact stays counted and stays in the
                    ' online address book.
                    CNT_OK += 1

                    If Pht Is Nothing = False Then
                        ' The whole photo file is loaded into memory. A missing or unreadable file
                        ' throws here, after the contact has been created, and is logged through
                        ' the outer Catch.
                        Dim fileData As Byte() = System.IO.File.ReadAllBytes(Pht)
                        Dim stream As Stream = New MemoryStream(fileData)
                        SinfoExists = 1
                        cr.SetPhoto(targetc, stream)
                    End If
                End If
            End If


        Catch ex As System.SystemException
            ' The same message is written once for each non-empty email, so one failure can
            ' produce up to three log lines.
            If Email1 <> "" And Not Email1 Is Nothing Then
                WriteErrorLog(ex.Message & " at the Contact " & Email1)
            End If
            If Email2 <> "" And Not Email2 Is Nothing Then
                WriteErrorLog(ex.Message & " at the Contact " & Email2)
            End If
            If Email3 <> "" And Not Email3 Is Nothing Then
                WriteErrorLog(ex.Message & " at the Contact " & Email3)
            End If
        End Try


    End Sub

    
End Class
