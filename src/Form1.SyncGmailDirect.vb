' Matches one incoming contact record against the contacts held in the form's arrays, then either
' updates the matched entry or inserts a new one through the GData Contacts API. SyncGmailtest
' first searches the parallel name arrays for an index whose given, additional and family names
' agree with the input. It then uses that index to take the Contact from gmailContacts. On a match
' it rewrites the entry's name, note, organization, home-page link, e-mails, postal addresses and
' phone numbers and sends it with cr.Update; otherwise it builds a fresh Contact from the same
' inputs and posts it with cr.Insert. Exceptions raised while building or sending an entry are
' caught and logged through WriteErrorLog, so the method returns normally after them.
Imports Google.GData.Contacts
Imports Google.GData.Extensions
Imports Google.Contacts
Imports Google.GData.Client

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Request object used for both the Update and the Insert call. It must be assigned before
    ''' SyncGmailtest runs; otherwise each call fails inside its Try block and only a log line is
    ''' written.
    ''' </summary>
    Dim cr As ContactsRequest
    ''' <summary>
    ''' Counts records whose update or insert path reached the end of its Try block without an
    ''' exception. It is incremented whether or not anything was actually sent to the service.
    ''' </summary>
    Dim cnt_run As Integer
    ''' <summary>
    ''' Compared against the local noteitem, which is a single space, so the extra CNT_OK increment
    ''' after an update happens only when this field holds some other value.
    ''' </summary>
    Dim p_nm As String = " "
    ''' <summary>
    ''' These arrays are parallel to each other and to gmailContacts. Index k of each must describe
    ''' the same contact, because a position found in a name array is used directly to pick the
    ''' contact in gmailContacts.
    ''' </summary>
    Dim gmailGivenNames(9999), gmailAdditionalNames(9999), gmailFamilyNames(9999) As String
    ''' <summary>
    ''' Holds the Contact objects themselves. A matched entry is edited in place, so the array keeps
    ''' the changes even if the following Update call fails.
    ''' </summary>
    Dim gmailContacts(9999) As Contact

    ''' <summary>
    ''' Takes one contact's fields as strings and sends the record to one of two paths: an update of
    ''' a matched entry or an insert of a new one. For the fields written below, Nothing and an
    ''' empty string both mean the field is absent. The flag NV carries the search result into the
    ''' update block and then decides whether the insert block runs.
    ''' </summary>
    Public Sub SyncGmailtest(ByVal FullName As String, ByVal Email1 As String, ByVal Email2 As String, ByVal Email3 As String, ByVal HomeAddress As String, _
                             ByVal HomeAddressStreet As String, ByVal HomeAddressCity As String, ByVal HomeAddressPostalCode As String, ByVal HomeAddressPostOfficeBox As String, _
                             ByVal HomeAddressState As String, ByVal HomeAddressCountry As String, ByVal BusinessAddress As String, _
                             ByVal BusinessAddressStreet As String, ByVal BusinessAddressCity As String, ByVal BusinessAddressPostalCode As String, _
                             ByVal BusinessAddressPostOfficeBox As String, ByVal BusinessAddressState As String, ByVal BusinessAddressCountry As String, _
                             ByVal MobileNumber As String, ByVal Home1Telephone As String, ByVal Home2Telephone As String, _
                             ByVal Business1Telephone As String, ByVal Business2Telephone As String, _
                             ByVal HomeFax As String, ByVal BusinessFax As String, ByVal webpage As String, ByVal pref As String, ByVal first As String, ByVal middle As String, ByVal last As String, ByVal suff As String, ByVal jobti As String, ByVal comp As String, ByVal notes As String)

        Dim ec2 As Contact
        Dim NV As Boolean = False
        Dim frst, mdl, lst As Boolean
        Dim noteitem As String = " "
        frst = False
        mdl = False
        lst = False
        Dim i As Integer = 0
        Dim pos As Integer = 0
        ' The presence flags for the search test Is Nothing only, so an empty string counts as a
        ' supplied name part and is searched for literally.
        frst = If(first Is Nothing, False, True)
        mdl = If(middle Is Nothing, False, True)
        lst = If(last Is Nothing, False, True)

        If FullName.Contains("New News") Then
        End If
        ' This finds the first stored person whose name parts all match. The search key is the
        ' given name if present, else the middle name, else the family name. After each rejected
        ' candidate, i moves past it, so every pass either exits or moves forward, and IndexOf
        ' ends the loop with -1 once no candidates remain. Example: given names
        ' {"Ann","Bob","Ann"}, middle names all Nothing, family names {"Lee","Kay","Ray"}, input
        ' Ann/Nothing/Ray. The first pass finds 0, where "Lee" does not match, so i becomes 1. The
        ' next pass finds 2, which matches, so gmailContacts(2) is updated.
        Do

            ' With a given name, the candidate must also match the supplied middle and family
            ' names; where the input lacks one of those parts, the stored part must be Nothing as
            ' well.
            If frst Then
                ' Array.IndexOf compares with Equals, so slots never assigned, which hold Nothing,
                ' are not returned for a non-null key. The later checks use the VB = operator,
                ' under which a stored Nothing equals an empty input.
                pos = Array.IndexOf(gmailGivenNames, first, i)
                If pos > -1 Then
                    If mdl Then
                        If gmailAdditionalNames(pos) = middle Then
                            If lst Then
                                If gmailFamilyNames(pos) = last Then
                                    NV = True
                                    Exit Do
                                Else
                                    i = pos + 1
                                End If
                            Else
                                ' No family name was supplied, so the candidate qualifies only if
                                ' its stored family name is also Nothing. A stored empty string
                                ' counts as present and is rejected.
                                If gmailFamilyNames(pos) Is Nothing Then
                                    NV = True
                                    Exit Do
                                Else
                                    i = pos + 1
                                End If
                            End If
                        Else
                            i = pos + 1
                        End If
                    Else
                        ' No middle name was supplied, so the candidate must have none stored
                        ' either; a matching given name alone is not enough.
                        If gmailAdditionalNames(pos) Is Nothing Then
                            If lst Then
                                If gmailFamilyNames(pos) = last Then
                                    NV = True
                                    Exit Do
                                Else
                                    i = pos + 1
                                End If
                            Else
                                If gmailFamilyNames(pos) Is Nothing Then
                                    NV = True
                                    Exit Do
                                Else
                                    i = pos + 1
                                End If
                            End If
                        Else
                            i = pos + 1
                        End If
                    End If
                Else
                    ' No later index holds this given name, so the record goes to the insert
                    ' block.
                    NV = False
                    Exit Do
                End If
            ElseIf mdl Then
                ' Without a given name the search keys on the middle name and accepts only
                ' candidates whose stored given name is Nothing. A person stored with a given name
                ' is therefore never matched by a record that lacks one.
                pos = Array.IndexOf(gmailAdditionalNames, middle, i)
                If pos > -1 Then
                    If gmailGivenNames(pos) Is Nothing Then
                        If lst Then
                            If gmailFamilyNames(pos) = last Then
                                NV = True
                                Exit Do
                            Else
                                i = pos + 1
                            End If
                        Else
                            If gmailFamilyNames(pos) Is Nothing Then
                                NV = True
                                Exit Do
                            Else
                                i = pos + 1
                            End If
                        End If
                    Else
                        i = pos + 1
                    End If
                Else
                    NV = False
                    Exit Do
                End If
            Else
                ' Family-name search: a candidate qualifies only when both its stored given and
                ' additional names are Nothing.
                pos = Array.IndexOf(gmailFamilyNames, last, i)
                If pos > -1 Then
                    If gmailGivenNames(pos) Is Nothing And gmailAdditionalNames(pos) Is Nothing Then
                        If lst Then
                            If gmailFamilyNames(pos) = last Then
                                NV = True
                                Exit Do
                            Else
                                i = pos + 1
                            End If
                        Else
                            ' Reached only when all three name parts are Nothing. IndexOf then
                            ' finds the first slot whose family name is Nothing; if that slot has
                            ' no other parts, the loop exits here, otherwise it keeps stepping.
                            ' Either way NV never becomes True, so such a record always goes to
                            ' the insert block.
                            Exit Do
                        End If
                    Else
                        i = pos + 1
                    End If
                Else
                    NV = False
                    Exit Do
                End If
            End If
        Loop

        If NV Then
            ' pos still holds the index at which the loop exited, which is the matched person's
            ' slot in every parallel array.
            ec2 = gmailContacts(pos)
            Try

                Dim chg1, chg As Integer

                ' NV stays True from here on, even if the Try block throws, so a matched contact
                ' whose update fails is logged and not re-created by the insert block below.
                NV = True
                ' chg1 records whether any input value was written to the entry, and it alone
                ' decides whether Update is sent.
                chg1 = 0
                ' Prefix and suffix are blanked first, so an update without them removes the
                ' stored ones. Given, middle and family names and the note are overwritten only
                ' when the input supplies them.
                ec2.Name.NamePrefix = ""
                ec2.Name.NameSuffix = ""
                ' VB string comparison treats Nothing as equal to an empty string, so pref <> ""
                ' already excludes Nothing. And evaluates both sides without short-circuiting,
                ' which causes no error here.
                If pref IsNot Nothing And pref <> "" Then
                    ec2.Name.NamePrefix = pref
                    chg1 = 1
                End If
                If suff IsNot Nothing And suff <> "" Then
                    ec2.Name.NameSuffix = suff
                    chg1 = 1
                End If

                If first IsNot Nothing And first <> "" Then
                    ec2.Name.GivenName = first
                    chg1 = 1
                End If
                If middle IsNot Nothing And middle <> "" Then
                    ec2.Name.AdditionalName = middle
                    chg1 = 1
                End If
                If last IsNot Nothing And last <> "" Then
                    ec2.Name.FamilyName = last
                    chg1 = 1
                End If
                If notes IsNot Nothing And notes <> "" Then
                    ec2.Content = notes
                    chg1 = 1
                End If

                ' Organizations are cleared and rebuilt only from the inputs, like the e-mails,
                ' addresses and phones below, so stored entries of these kinds that the record
                ' does not repeat are dropped.
                ec2.ContactEntry.Organizations.Clear()
                chg = 0
                ' One Organization collects both job title and company, and it is added only when
                ' chg shows at least one of them was set.
                Dim _org2 As New Google.GData.Extensions.Organization

                If jobti IsNot Nothing And jobti <> "" Then
                    _org2.Title = jobti
                    chg = 1
                End If
                If comp IsNot Nothing And comp <> "" Then
                    _org2.Name = comp
                    _org2.Label = comp
                    chg = 1
                End If
                If chg = 1 Then
                    ' The label defaults to the company name; when only a job title is given, the
                    ' title becomes the label instead. Example: comp Nothing and jobti "Engineer"
                    ' give Title and Label both "Engineer" and no Name.
                    If (comp = "" Or comp = Nothing) AndAlso (jobti <> "" And jobti IsNot Nothing) Then
                        _org2.Label = jobti
                    End If
                    ec2.Organizations.Add(_org2)
                    chg1 = 1
                End If

                ' Home-page links are replaced only when a web page is supplied. With no web page,
                ' the stored links are left as they are, unlike the collections cleared below.
                If webpage <> "" And webpage IsNot Nothing Then

                    If ec2.ContactEntry.Websites.Count > 0 Then
                        ' Runs from the last index down so that RemoveAt does not shift entries
                        ' not yet visited. Example: rels {home-page, blog, home-page} remove index
                        ' 2, keep index 1 and remove index 0, leaving {blog}.
                        For c As Integer = ec2.ContactEntry.Websites.Count - 1 To 0 Step -1
                            If ec2.ContactEntry.Websites(c).Rel = "home-page" Then

                                ec2.ContactEntry.Websites.RemoveAt(c)

                            End If
                        Next
                        ' Added after the old home-page links are removed, so the entry ends with
                        ' exactly one home-page link, the new one, while links with other rels
                        ' remain.
                        Dim _webs As New Google.GData.Contacts.Website
                        _webs.Href = webpage
                        _webs.Rel = "home-page"
                        ec2.ContactEntry.Websites.Add(_webs)
                        chg1 = 1
                    Else

                        Dim _web2 As New Google.GData.Contacts.Website
                        _web2.Href = webpage
                        _web2.Rel = "home-page"
                        ec2.ContactEntry.Websites.Add(_web2)
                        chg1 = 1
                    End If
                End If
                ' Cleared before rebuilding, so the entry's addresses, e-mails and numbers
                ' afterwards come only from this call's inputs. If chg1 is still 0 at the end,
                ' these cleared collections are changed only locally and not sent.
                ec2.PostalAddresses.Clear()
                ec2.Emails.Clear()
                ec2.Phonenumbers.Clear()

                ' Email1 is tagged home, while Email2 and Email3 are both tagged work.
                If Email1 <> "" And Email1 IsNot Nothing Then
                    Dim _email As New Google.GData.Extensions.EMail(Email1)

                    _email.Rel = "http://schemas.google.com/g/2005#home"
                    ec2.Emails.Add(_email)
                    chg1 = 1
                End If
                If Email2 <> "" And Email2 IsNot Nothing Then
                    Dim _email As New Google.GData.Extensions.EMail(Email2)
                    _email.Rel = "http://schemas.google.com/g/2005#work"
                    ec2.Emails.Add(_email)
                    chg1 = 1
                End If
                If Email3 <> "" And Email3 IsNot Nothing Then
                    Dim _email As New Google.GData.Extensions.EMail(Email3)
                    _email.Rel = "http://schemas.google.com/g/2005#work"
                    ec2.Emails.Add(_email)
                    chg1 = 1
                End If
                ' A single structured home address is filled from whichever parts are present. ad1
                ' makes sure it is attached only when at least one part was set, so no empty
                ' address element is added.
                Dim home_ad As New Google.GData.Extensions.StructuredPostalAddress
                Dim ad1, ad2 As Integer
                ad1 = 0
                If HomeAddress <> "" And HomeAddress IsNot Nothing Then
                    home_ad.Housename = HomeAddress
                    ad1 = 1
                End If


                If HomeAddressStreet <> "" And HomeAddressStreet IsNot Nothing Then
                    home_ad.Street = HomeAddressStreet
                    ad1 = 1
                End If
                If HomeAddressCity <> "" And HomeAddressCity IsNot Nothing Then
                    home_ad.City = HomeAddressCity
                    ad1 = 1
                End If
                If HomeAddressPostalCode <> "" And HomeAddressPostalCode IsNot Nothing Then
                    home_ad.Postcode = HomeAddressPostalCode
                    ad1 = 1
                End If
                If HomeAddressPostOfficeBox <> "" And HomeAddressPostOfficeBox IsNot Nothing Then
                    home_ad.Pobox = HomeAddressPostOfficeBox
                    ad1 = 1
                End If
                If HomeAddressState <> "" And HomeAddressState IsNot Nothing Then
                    home_ad.Region = HomeAddressState
                    ad1 = 1
                End If
                If HomeAddressCountry <> "" And HomeAddressCountry IsNot Nothing Then
                    home_ad.Country = HomeAddressCountry
                    ad1 = 1
                End If
                ' Example: with only HomeAddressCity set to "Springfield", the entry gets one home
                ' address containing just that City.
                If ad1 = 1 Then
                    home_ad.Rel = "http://schemas.google.com/g/2005#home"
                    ec2.PostalAddresses.Add(home_ad)
                    chg1 = 1
                End If


                ' The business address follows the same rule, using ad2, and is tagged work.
                Dim bus_ad As New Google.GData.Extensions.StructuredPostalAddress

                ad2 = 0
                If BusinessAddress IsNot Nothing And BusinessAddress <> "" Then
                    bus_ad.Housename = BusinessAddress
                    ad2 = 1
                End If


                If BusinessAddressStreet IsNot Nothing And BusinessAddressStreet <> "" Then
                    bus_ad.Street = BusinessAddressStreet
                    ad2 = 1
                End If
                If BusinessAddressCity IsNot Nothing And BusinessAddressCity <> "" Then
                    bus_ad.City = BusinessAddressCity
                    ad2 = 1
                End If
                If BusinessAddressPostalCode IsNot Nothing And BusinessAddressPostalCode <> "" Then
                    bus_ad.Postcode = BusinessAddressPostalCode
                    ad2 = 1
                End If
                If BusinessAddressPostOfficeBox IsNot Nothing And BusinessAddressPostOfficeBox <> "" Then
                    bus_ad.Pobox = BusinessAddressPostOfficeBox
                    ad2 = 1
                End If
                If BusinessAddressState IsNot Nothing And BusinessAddressState <> "" Then
                    bus_ad.Region = BusinessAddressState
                    ad2 = 1
                End If
                If BusinessAddressCountry IsNot Nothing And BusinessAddressCountry <> "" Then
                    bus_ad.Country = BusinessAddressCountry
                    ad2 = 1
                End If
                If ad2 = 1 Then
                    bus_ad.Rel = "http://schemas.google.com/g/2005#work"
                    ec2.PostalAddresses.Add(bus_ad)
                    chg1 = 1
                End If
                ' Each supplied number becomes its own PhoneNumber element. Two home and two work
                ' numbers may share the same rel, while the faxes get their own work_fax and
                ' home_fax rels.
                If MobileNumber <> "" And MobileNumber IsNot Nothing Then
                    Dim _phone As New Google.GData.Extensions.PhoneNumber()
                    ' The number text is held in the element's Value, which the SimpleElement
                    ' base type declares.
                    _phone.Value = MobileNumber
                    _phone.Rel = "http://schemas.google.com/g/2005#mobile"
                    ec2.Phonenumbers.Add(_phone)
                    chg1 = 1
                End If
                If Home1Telephone <> "" And Home1Telephone IsNot Nothing Then
                    Dim _phone As New Google.GData.Extensions.PhoneNumber()
                    _phone.Value = Home1Telephone
                    _phone.Rel = "http://schemas.google.com/g/2005#home"
                    ec2.Phonenumbers.Add(_phone)
                    chg1 = 1
                End If
                If Home2Telephone <> "" And Home2Telephone IsNot Nothing Then
                    Dim _phone As New Google.GData.Extensions.PhoneNumber()
                    _phone.Value = Home2Telephone
                    _phone.Rel = "http://schemas.google.com/g/2005#home"
                    ec2.Phonenumbers.Add(_phone)
                    chg1 = 1
                End If
                If Business1Telephone <> "" And Business1Telephone IsNot Nothing Then
                    Dim _phone As New Google.GData.Extensions.PhoneNumber()
                    _phone.Value = Business1Telephone
                    _phone.Rel = "http://schemas.google.com/g/2005#work"
                    ec2.Phonenumbers.Add(_phone)
                    chg1 = 1
                End If
                If Business2Telephone <> "" And Business2Telephone IsNot Nothing Then
                    Dim _phone As New Google.GData.Extensions.PhoneNumber()
                    _phone.Value = Business2Telephone
                    _phone.Rel = "http://schemas.google.com/g/2005#work"
                    ec2.Phonenumbers.Add(_phone)
                    chg1 = 1
                End If

                If BusinessFax <> "" And BusinessFax IsNot Nothing Then
                    Dim _phone As New Google.GData.Extensions.PhoneNumber()
                    _phone.Value = BusinessFax
                    _phone.Rel = "http://schemas.google.com/g/2005#work_fax"
                    ec2.Phonenumbers.Add(_phone)
                    chg1 = 1
                End If

                If HomeFax <> "" And HomeFax IsNot Nothing Then
                    Dim _phone As New Google.GData.Extensions.PhoneNumber()
                    _phone.Value = HomeFax
                    _phone.Rel = "http://schemas.google.com/g/2005#home_fax"
                    ec2.Phonenumbers.Add(_phone)
                    chg1 = 1
                End If
                ' Update is sent only when chg1 shows at least one input value was applied. The
                ' entry returned by the service is not used.
                If chg1 = 1 Then
                    Dim Contact3 As Contact

                    Contact3 = cr.Update(ec2)
                End If

                ' Both counters advance once the update path gets here without an exception,
                ' whether or not Update was actually sent.
                cnt_run = cnt_run + 1

                CNT_OK += 1

                ' noteitem is always the single space set at the top of the method, so this second
                ' increment depends only on the value in p_nm.
                If noteitem <> p_nm Then
                    CNT_OK += 1

                End If
            Catch ex As Exception
                ' The message is logged with the contact's stored full name, and execution
                ' continues. Because NV remains True, the insert block is skipped.
                WriteErrorLog(ex.Message & " at the Contact " & ec2.Name.FullName)

            End Try
        Else
            ' Explicit reset so the insert block below runs for every unmatched record.
            NV = False
        End If


        If NV = False Then
            ' The insert path builds the entry from scratch with the same field mappings and rel
            ' values as the update path. It also sets FullName, which the update path leaves as
            ' stored.
            Dim ec As Contact = New Contact
            Try
                ' ch plays the role of chg1: the entry is posted only if at least one field was
                ' set. FullName alone does not set ch, so a record with only a full name is not
                ' inserted.
                Dim ch, chg As Integer
                ch = 0

                ec.Name.FullName = FullName

                If pref IsNot Nothing And pref <> "" Then
                    ec.Name.NamePrefix = pref
                    ch = 1
                End If
                If suff IsNot Nothing And suff <> "" Then
                    ec.Name.NameSuffix = suff
                    ch = 1
                End If
                If first IsNot Nothing And first <> "" Then
                    ec.Name.GivenName = first
                    ch = 1
                End If
                If middle IsNot Nothing And middle <> "" Then
                    ec.Name.AdditionalName = middle
                    ch = 1
                End If
                If last IsNot Nothing And last <> "" Then
                    ec.Name.FamilyName = last
                    ch = 1
                End If
                If notes IsNot Nothing And notes <> "" Then
                    ec.Content = notes
                    ch = 1
                End If
                ' Same organization and label rule as in the update path: the company is the
                ' default label, and the title is used when no company is given.
                Dim _org2 As New Google.GData.Extensions.Organization
                chg = 0

                If jobti IsNot Nothing And jobti <> "" Then
                    _org2.Title = jobti
                    chg = 1
                End If
                If comp IsNot Nothing And comp <> "" Then
                    _org2.Name = comp
                    _org2.Label = comp
                    chg = 1
                End If
                If chg = 1 Then
                    If (comp = "" Or comp = Nothing) AndAlso (jobti <> "" And jobti IsNot Nothing) Then
                        _org2.Label = jobti
                    End If

                    ec.Organizations.Add(_org2)
                    ch = 1
                End If
                ' Adds the home-page link with the same rel token as in the update path.
                If webpage IsNot Nothing And webpage <> "" Then

                    If ec.ContactEntry.Websites.Count > 0 Then
                        For c As Integer = 0 To ec.ContactEntry.Websites.Count - 1
                            If ec.ContactEntry.Websites(c).Rel = "home-page" Then

                                ec.ContactEntry.Websites.RemoveAt(c)

                            End If
                        Next
                        Dim _webs As New Google.GData.Contacts.Website
                        _webs.Href = webpage
                        _webs.Rel = "home-page"
                        ec.ContactEntry.Websites.Add(_webs)
                        ch = 1
                    Else
                        Dim _web2 As New Google.GData.Contacts.Website
                        _web2.Href = webpage
                        _web2.Rel = "home-page"
                        ec.ContactEntry.Websites.Add(_web2)
                        ch = 1

                    End If
                End If


                ' Same rels as in the update path: home for Email1, work for Email2 and Email3.
                If Email1 <> "" And Email1 IsNot Nothing Then
                    Dim _email As New Google.GData.Extensions.EMail(Email1)
                    _email.Rel = "http://schemas.google.com/g/2005#home"
                    ec.Emails.Add(_email)
                    ch = 1
                End If
                If Email2 <> "" And Email2 IsNot Nothing Then
                    Dim _email As New Google.GData.Extensions.EMail(Email2)
                    _email.Rel = "http://schemas.google.com/g/2005#work"
                    ec.Emails.Add(_email)
                    ch = 1
                End If
                If Email3 <> "" And Email3 IsNot Nothing Then
                    Dim _email As New Google.GData.Extensions.EMail(Email3)
                    _email.Rel = "http://schemas.google.com/g/2005#work"
                    ec.Emails.Add(_email)
                    ch = 1
                End If


                ' Addresses follow the update path's rule: each is added only if at least one of
                ' its parts is present.
                Dim home_ad As New Google.GData.Extensions.StructuredPostalAddress
                Dim ad1, ad2 As Integer
                ad1 = 0

                If HomeAddress <> "" And HomeAddress IsNot Nothing Then
                    home_ad.Housename = HomeAddress
                    ad1 = 1
                End If
                If HomeAddressStreet IsNot Nothing And HomeAddressStreet <> "" Then
                    home_ad.Street = HomeAddressStreet
                    ad1 = 1
                End If
                If HomeAddressCity IsNot Nothing And HomeAddressCity <> "" Then
                    home_ad.City = HomeAddressCity
                    ad1 = 1
                End If
                If HomeAddressPostalCode IsNot Nothing And HomeAddressPostalCode <> "" Then
                    home_ad.Postcode = HomeAddressPostalCode
                    ad1 = 1
                End If
                If HomeAddressPostOfficeBox IsNot Nothing And HomeAddressPostOfficeBox <> "" Then
                    home_ad.Pobox = HomeAddressPostOfficeBox
                    ad1 = 1
                End If
                If HomeAddressState IsNot Nothing And HomeAddressState <> "" Then
                    home_ad.Region = HomeAddressState
                    ad1 = 1
                End If
                If HomeAddressCountry IsNot Nothing And HomeAddressCountry <> "" Then
                    home_ad.Country = HomeAddressCountry
                    ad1 = 1
                End If
                If ad1 = 1 Then
                    home_ad.Rel = "http://schemas.google.com/g/2005#home"
                    ec.PostalAddresses.Add(home_ad)
                    ch = 1
                End If


                ad2 = 0
                Dim bus_ad As New Google.GData.Extensions.StructuredPostalAddress

                If BusinessAddress IsNot Nothing And BusinessAddress <> "" Then
                    bus_ad.Housename = BusinessAddress
                    ad2 = 1
                End If
                If BusinessAddressStreet IsNot Nothing And BusinessAddressStreet <> "" Then
                    bus_ad.Street = BusinessAddressStreet
                    ad2 = 1
                End If
                If BusinessAddressCity IsNot Nothing And BusinessAddressCity <> "" Then
                    bus_ad.City = BusinessAddressCity
                    ad2 = 1
                End If
                If BusinessAddressPostalCode IsNot Nothing And BusinessAddressPostalCode <> "" Then
                    bus_ad.Postcode = BusinessAddressPostalCode
                    ad2 = 1
                End If
                If BusinessAddressPostOfficeBox IsNot Nothing And BusinessAddressPostOfficeBox <> "" Then
                    bus_ad.Pobox = BusinessAddressPostOfficeBox
                    ad2 = 1
                End If
                If BusinessAddressState IsNot Nothing And BusinessAddressState <> "" Then
                    bus_ad.Region = BusinessAddressState
                    ad2 = 1
                End If
                If BusinessAddressCountry IsNot Nothing And BusinessAddressCountry <> "" Then
                    bus_ad.Country = BusinessAddressCountry
                    ad2 = 1
                End If
                If ad2 = 1 Then
                    bus_ad.Rel = "http://schemas.google.com/g/2005#work"
                    ec.PostalAddresses.Add(bus_ad)
                    ch = 1
                End If

                ' Phone numbers use the same rel for each field as in the update path.
                If MobileNumber <> "" And MobileNumber IsNot Nothing Then
                    Dim _phone As New Google.GData.Extensions.PhoneNumber()
                    _phone.Value = MobileNumber
                    _phone.Rel = "http://schemas.google.com/g/2005#mobile"
                    ec.Phonenumbers.Add(_phone)
                    ch = 1
                End If
                If Home1Telephone <> "" And Home1Telephone IsNot Nothing Then
                    Dim _phone As New Google.GData.Extensions.PhoneNumber()
                    _phone.Value = Home1Telephone
                    _phone.Rel = "http://schemas.google.com/g/2005#home"
                    ec.Phonenumbers.Add(_phone)
                    ch = 1
                End If
                If Home2Telephone <> "" And Home2Telephone IsNot Nothing Then
                    Dim _phone As New Google.GData.Extensions.PhoneNumber()
                    _phone.Value = Home2Telephone
                    _phone.Rel = "http://schemas.google.com/g/2005#home"
                    ec.Phonenumbers.Add(_phone)
                    ch = 1
                End If
                If Business1Telephone <> "" And Business1Telephone IsNot Nothing Then
                    Dim _phone As New Google.GData.Extensions.PhoneNumber()
                    _phone.Value = Business1Telephone
                    _phone.Rel = "http://schemas.google.com/g/2005#work"
                    ec.Phonenumbers.Add(_phone)

                    ch = 1
                End If
                If Business2Telephone <> "" And Business2Telephone IsNot Nothing Then
                    Dim _phone As New Google.GData.Extensions.PhoneNumber()
                    _phone.Value = Business2Telephone
                    _phone.Rel = "http://schemas.google.com/g/2005#work"
                    ec.Phonenumbers.Add(_phone)

                    ch = 1
                End If
                If BusinessFax <> "" And BusinessFax IsNot Nothing Then
                    Dim _phone As New Google.GData.Extensions.PhoneNumber()
                    _phone.Value = BusinessFax
                    _phone.Rel = "http://schemas.google.com/g/2005#work_fax"
                    ec.Phonenumbers.Add(_phone)
                    ch = 1
                End If
                If HomeFax <> "" And HomeFax IsNot Nothing Then
                    Dim _phone As New Google.GData.Extensions.PhoneNumber()
                    _phone.Value = HomeFax
                    _phone.Rel = "http://schemas.google.com/g/2005#home_fax"
                    ec.Phonenumbers.Add(_phone)
                    ch = 1
                End If

                ' In the Google Contacts API, "default" names the contacts feed of the account the
                ' request is authenticated as, and the new entry is posted to that feed.
                Dim contactsUri As Uri = New Uri(ContactsQuery.CreateContactsUri("default"))
                Dim Contact As Contact
                If ch = 1 Then
                    Contact = cr.Insert(contactsUri, ec)

                End If
                ' The counters advance even when ch is 0 and nothing was posted, as long as no
                ' exception occurred.
                cnt_run = cnt_run + 1
                CNT_OK += 1

            Catch err As System.Exception
                ' Insert failures are logged with the supplied full name and not rethrown, so the
                ' method returns normally.
                WriteErrorLog(err.Message & " at the Contact " & ec.Name.FullName)

            End Try

        End If

    End Sub


End Class
