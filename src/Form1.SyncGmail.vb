Imports Google.GData.Client
Imports Google.GData.Contacts
Imports System.Net
Imports System.Data.OleDb
Imports Google.Contacts


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Brings one address-book record into the contacts account. A match on first, middle and last
    ''' name against the parallel arrays gmailGivenNames, gmailAdditionalNames and gmailFamilyNames
    ''' picks the existing entry gmailContacts(Indx), which is compared field by field and sent back
    ''' with one Update call only if something changed. Without a match, a new contact is built and
    ''' queued in newGmailContacts for a later batch insert. Errors from either path are written to
    ''' the error log and never rethrown, so one bad record does not stop the caller's run.
    ''' </summary>
    Sub SyncGmail(ByVal FullName As String, ByVal Email1 As String, ByVal Email2 As String, ByVal Email3 As String, ByVal HomeAddress As String _
            , ByVal HomeAddressStreet As String, ByVal HomeAddressCity As String, ByVal HomeAddressPostalCode As String, ByVal HomeAddressPostOfficeBox As String _
            , ByVal HomeAddressState As String, ByVal HomeAddressCountry As String, ByVal BusinessAddress As String, ByVal BusinessAddressStreet As String, ByVal BusinessAddressCity As String, ByVal BusinessAddressPostalCode As String _
            , ByVal BusinessAddressPostOfficeBox As String, ByVal BusinessAddressState As String, ByVal BusinessAddressCountry As String, ByVal MobileNumber As String _
            , ByVal Home1Telephone As String, ByVal Home2Telephone As String, ByVal Business1Telephone As String, ByVal Business2Telephone As String, ByVal HomeFax As String _
            , ByVal BusinessFax As String, ByVal webpage As String, ByVal pref As String, ByVal first As String, ByVal middle As String, ByVal last As String, ByVal suff As String _
            , ByVal jobti As String, ByVal comp As String, ByVal notes As String, ByVal Grpc As String, ByVal Pht As String, ByVal Fileas As String)


        ' Every parameter is run through TrimSp once, before anything else reads it. The group
        ' override, the name search and every field comparison below therefore work on the values
        ' TrimSp returns. The later Is Nothing guards still protect each value before a string
        ' method is called on it.
        FullName = TrimSp(FullName)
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
        pref = TrimSp(pref)
        first = TrimSp(first)
        middle = TrimSp(middle)
        last = TrimSp(last)
        suff = TrimSp(suff)
        jobti = TrimSp(jobti)
        comp = TrimSp(comp)
        notes = TrimSp(notes)
        ' Grpc is trimmed here before the CheckBox2 override below, which may then replace it with
        ' the group selected in ComboBox4.
        Grpc = TrimSp(Grpc)
        Pht = TrimSp(Pht)
        Fileas = TrimSp(Fileas)


        ' The phone numbers get a second pass with TrimStart and TrimEnd, which strip leading and
        ' trailing whitespace, so " 555 0100 " becomes "555 0100". The phone comparisons further
        ' down use plain <> without trimming, so any padding has to be gone before that point. The
        ' guard is needed because calling a method on Nothing throws NullReferenceException.
        If Home1Telephone IsNot Nothing Then Home1Telephone = Home1Telephone.TrimStart().TrimEnd()
        If Home2Telephone IsNot Nothing Then Home2Telephone = Home2Telephone.TrimStart().TrimEnd()
        If Business1Telephone IsNot Nothing Then Business1Telephone = Business1Telephone.TrimStart().TrimEnd()
        If Business2Telephone IsNot Nothing Then Business2Telephone = Business2Telephone.TrimStart().TrimEnd()
        If MobileNumber IsNot Nothing Then MobileNumber = MobileNumber.TrimStart().TrimEnd()

        ' VB comparison treats Nothing as "", so "<> """ is False for Nothing as well. And
        ' evaluates both sides, but neither side throws on Nothing.
        If comp IsNot Nothing And comp <> "" Then
            ' Company and job title are trimmed here too, but only when they hold text, so TrimEnd
            ' is never called on Nothing. Later code compares the job title after trimming both
            ' sides again. The company is compared against the stored organization name as is.
            comp = comp.TrimEnd().TrimStart()
        End If
        ' The job title gets the same one-time trim as the company, before it reaches the
        ' organization section.
        If jobti IsNot Nothing And jobti <> "" Then
            jobti = jobti.TrimEnd().TrimStart()
        End If

        ' When CheckBox2 is checked and ComboBox4 has text, every branch below replaces Grpc with
        ' that text. The record's own group list is dropped in favour of the one selected group.
        If CheckBox2.Checked = True And ComboBox4.Text IsNot Nothing And ComboBox4.Text <> "" Then
            If Grpc IsNot Nothing Then
                If Grpc.Contains(ComboBox4.Text) = False Then
                    Grpc = ComboBox4.Text
                Else
                    Grpc = ComboBox4.Text
                End If
            Else
                Grpc = ComboBox4.Text
            End If
        End If

        ' With CheckBox4 checked, the file-as value is used as the full name for both the update
        ' and the insert path.
        If CheckBox4.Checked Then
            ' If the file-as value is empty, FullName becomes empty as well. The update path then
            ' leaves the stored full name alone, while a new contact is given that empty value as
            ' its full name.
            FullName = Fileas
        End If

        ' Indx is the position of the current candidate in the three name arrays. After a match,
        ' the same number selects the entry in gmailContacts.
        Dim Indx As Integer
        ' Cont is assigned only on the match path. The insert path builds its own contact in NC.
        Dim Cont As Google.Contacts.Contact
        Dim Contact_Found As Boolean = False
        Dim fnm1, fnm2 As Boolean
        ' fnm0 holds a single space and is read only when a matched contact is counted, where it
        ' is compared with p_nm.
        Dim fnm0 = " "
        fnm1 = False
        Dim fnmh As Boolean = False
        fnm2 = False
        ' FirstNameIndex is the start position for every Array.IndexOf call, whichever array is
        ' searched. Each rejected hit moves it to one past that hit, and the hit is never before
        ' the start. So it only grows, and the loop makes at most one pass per array entry plus a
        ' final empty search.
        Dim FirstNameIndex As Integer = 0
        Indx = 0

        ' Presence here means not Nothing, so an empty string still counts as a given name part
        ' and is looked up as one.
        fnm1 = first IsNot Nothing
        ' fnmh decides whether a candidate must carry the same middle name (True) or must have
        ' none at all (False).
        fnmh = middle IsNot Nothing
        ' fnm2 does the same for the last name. With it, the family names must compare equal.
        ' Without it, the candidate's family name must be Nothing.
        fnm2 = last IsNot Nothing

        ' The search key is the first name if present, else the middle name, else the last name.
        ' Each pass finds the next array entry equal to the key, starting at FirstNameIndex. If
        ' the other two name parts disagree, the search restarts one past that hit, so a duplicate
        ' first name such as two "John" rows does not hide a later exact match. When no further
        ' hit exists, the loop ends with Contact_Found False and the record is inserted.
        Do

            ' The first name is the search key whenever the record has one, even if the middle and
            ' last names are also present.
            If fnm1 = True Then

                ' Array.IndexOf compares elements with String equality, so the key must match
                ' exactly, and an empty-string key does not find entries that are Nothing. The VB
                ' = used for the middle and last names treats those as equal. Example: given names
                ' John, Ann, John; middle Nothing, Nothing, Paul; last Smith, Lee, Smith. For the
                ' record John Paul Smith, the first pass hits 0, whose middle name differs, so the
                ' search restarts at 1. It hits 2, where middle and last agree, giving Indx = 2.
                Indx = Array.IndexOf(gmailGivenNames, first, FirstNameIndex)

                ' Indx is -1 when no entry at or after FirstNameIndex holds the key.
                If Indx > -1 Then
                    If fnmh = True Then
                        ' VB string equality treats Nothing and "" as equal, so an entry stored as
                        ' Nothing matches an empty middle name here.
                        If gmailAdditionalNames(Indx) = middle Then
                            If fnm2 Then
                                ' Here too VB = treats Nothing and "" as equal, so a stored
                                ' Nothing family name matches an empty last name.
                                If gmailFamilyNames(Indx) = last Then
                                    Contact_Found = True
                                Else
                                    ' The rejected hit is skipped by restarting one past it.
                                    ' Continue Do goes back to the top, which takes the same
                                    ' branch again because the presence flags never change inside
                                    ' the loop.
                                    FirstNameIndex = Indx + 1
                                    Continue Do
                                End If
                            Else
                                ' Without a last name in the record, only entries whose last name
                                ' is also Nothing count as a match. An entry with any last name is
                                ' skipped.
                                If gmailFamilyNames(Indx) Is Nothing Then
                                    Contact_Found = True
                                Else
                                    FirstNameIndex = Indx + 1
                                    Continue Do
                                End If
                            End If


                        Else
                            FirstNameIndex = Indx + 1
                            Continue Do
                        End If

                    Else
                        ' When the record has no middle name, only entries whose middle name is
                        ' Nothing can match. This keeps "John Smith" from matching "John Paul
                        ' Smith".
                        If gmailAdditionalNames(Indx) Is Nothing Then
                            If fnm2 Then
                                If gmailFamilyNames(Indx) = last Then
                                    Contact_Found = True
                                Else
                                    FirstNameIndex = Indx + 1
                                    Continue Do
                                End If
                            Else
                                If gmailFamilyNames(Indx) Is Nothing Then
                                    Contact_Found = True
                                Else
                                    FirstNameIndex = Indx + 1
                                    Continue Do
                                End If
                            End If

                        Else
                            FirstNameIndex = Indx + 1
                            Continue Do
                        End If
                    End If
                    ' Every non-matching path above has already continued the loop, so this exit
                    ' is reached only with Contact_Found set to True.
                    Exit Do
                Else
                    ' No entry from FirstNameIndex onward holds the key, and every earlier hit was
                    ' rejected, so the record counts as new.
                    Contact_Found = False
                    Exit Do
                End If

            ElseIf fnmh = True Then

                ' With no first name, the middle name becomes the key and gmailAdditionalNames is
                ' searched, still starting from FirstNameIndex.
                Indx = Array.IndexOf(gmailAdditionalNames, middle, FirstNameIndex)

                If Indx > -1 Then
                    ' This branch is reached only when the record has no first name, so a
                    ' candidate must also lack a first name to be the same person.
                    If gmailGivenNames(Indx) Is Nothing Then
                        If fnm2 Then
                            If gmailFamilyNames(Indx) = last Then
                                Contact_Found = True
                            Else
                                FirstNameIndex = Indx + 1
                                Continue Do
                            End If
                        Else
                            If gmailFamilyNames(Indx) Is Nothing Then
                                Contact_Found = True
                            Else
                                FirstNameIndex = Indx + 1
                                Continue Do
                            End If
                        End If


                    Else
                        FirstNameIndex = Indx + 1
                        Continue Do
                    End If
                Else
                    Contact_Found = False
                    Exit Do
                End If

            Else
                ' Both first and middle name are Nothing here. If the last name is also Nothing,
                ' IndexOf searches for Nothing and lands on entries whose family name is missing.
                Indx = Array.IndexOf(gmailFamilyNames, last, FirstNameIndex)
                If Indx > -1 Then
                    ' Last-name-only search: a candidate matches only if it has neither first nor
                    ' middle name.
                    If gmailGivenNames(Indx) Is Nothing And gmailAdditionalNames(Indx) Is Nothing Then
                        ' This is reached only when the record has no name part at all. The loop
                        ' exits with Contact_Found False, so the record always goes down the
                        ' insert path.
                        If fnm2 = False Then
                            Exit Do
                        Else
                            If gmailFamilyNames(Indx) = last Then
                                Contact_Found = True
                            Else
                                FirstNameIndex = Indx + 1
                                Continue Do
                            End If
                        End If
                    Else
                        FirstNameIndex = Indx + 1
                        Continue Do
                    End If
                Else
                    ' As in the other branches, running out of hits sends the record down the
                    ' insert path.
                    Contact_Found = False
                    Exit Do
                End If
            End If
            ' A match found in the middle-name or last-name branch falls through to here. This
            ' exit stops the Do from repeating, so the loop only runs again through Continue Do.
            Exit Do

        Loop
        ' From here the existing entry is edited in memory. Each section compares one group of
        ' fields with the record, edits Cont and raises UPD. Only at the end is a single Update
        ' sent.
        If Contact_Found Then

            ' Indx is still the array position of the matched name, and gmailContacts is indexed in
            ' step with the name arrays.
            Cont = gmailContacts(Indx)

            ' The whole update path runs inside this Try. An exception in any section skips every
            ' later section, the Update call and the counters for this record.
            Try
                ' UPD is one flag for the whole contact. Any section that changes Cont sets it to
                ' 1 and nothing resets it, so later sections, such as the formatted addresses,
                ' also see changes made earlier.
                Dim UPD As Integer = 0
                ' The full name is only sent when it differs after trimming and CR removal. An
                ' empty input full name leaves the stored one alone.
                If FullName IsNot Nothing And FullName <> "" Then

                    ' Replace(vbCr, "") removes carriage returns anywhere in the text, not only at
                    ' the ends. A stored "Jane Doe" followed by a CR and the input "Jane Doe"
                    ' therefore compare equal and trigger nothing. If(..., "") turns a missing
                    ' stored full name into an empty string, so the trim calls cannot fail on
                    ' Nothing.
                    Dim FN = FullName.TrimEnd().TrimStart().Replace(vbCr, "")
                    Dim CFN = If(Cont.Name.FullName, "").TrimEnd().TrimStart().Replace(vbCr, "")
                    If FN <> CFN Then
                        ' The input value is written, not the normalized FN used for the
                        ' comparison.
                        Cont.Name.FullName = FullName
                        UPD = 1
                    End If

                End If

                ' Prefix and suffix are only ever set, never cleared. An empty input keeps
                ' whatever the contact already has.
                If pref IsNot Nothing And pref <> "" Then
                    ' The prefix is compared as is, with no trimming or CR removal on the stored
                    ' side.
                    If pref <> Cont.Name.NamePrefix Then
                        Cont.Name.NamePrefix = pref
                        UPD = 1
                    End If

                End If
                If suff IsNot Nothing And suff <> "" Then
                    ' The suffix follows the same rule as the prefix: exact comparison, set only
                    ' when the input has text.
                    If suff <> Cont.Name.NameSuffix Then
                        Cont.Name.NameSuffix = suff
                        UPD = 1
                    End If

                End If
                ' Unlike prefix and suffix, notes are mirrored. An empty input clears the stored
                ' content.
                If notes IsNot Nothing And notes <> "" Then

                    ' When both sides hold text, they are compared after trimming and CR removal.
                    ' A stored note that is empty or Nothing is simply overwritten.
                    If Cont.Content IsNot Nothing And Cont.Content <> "" Then
                        If Cont.Content.TrimStart().TrimEnd().Replace(vbCr, "") <> notes.TrimStart().TrimEnd().Replace(vbCr, "") Then
                            Cont.Content = notes
                            UPD = 1
                        End If
                    Else
                        Cont.Content = notes
                        UPD = 1
                    End If
                Else
                    ' Nothing compares equal to "" here, so a contact with no content is not
                    ' rewritten and UPD stays as it was.
                    If Cont.Content <> "" Then
                        Cont.Content = ""
                        UPD = 1
                    End If
                End If

                ' UPDJobTi collects organization changes apart from UPD, so the label rule below
                ' runs only when the title or company actually changed. It is then folded into
                ' UPD.
                Dim UPDJobTi As Integer = 0
                ' Org is created up front, but it is only filled and attached when the contact has
                ' no organization yet.
                Dim Org As New Google.GData.Extensions.Organization

                ' Only the first organization entry is synced, and any others are left untouched.
                ' Title and company are each cleared when the input is empty.
                If Cont.ContactEntry.Organizations.Count > 0 Then

                    ' The title takes one of three cases. When both sides have text, they are
                    ' compared normalized. When the stored title is empty, it is set. When the
                    ' input is empty, a stored title is cleared.
                    If jobti IsNot Nothing And jobti <> "" Then

                        If Cont.Organizations(0).Title IsNot Nothing And Cont.Organizations(0).Title <> "" Then
                            Dim CJbT = Cont.Organizations(0).Title.TrimStart().TrimEnd().Replace(vbCr, "")
                            Dim jbT = jobti.TrimStart().TrimEnd().Replace(vbCr, "")

                            ' Example: a stored "Manager" with a trailing CR and the input
                            ' "Manager" compare equal, so nothing changes.
                            If CJbT <> jbT Then
                                Cont.Organizations(0).Title = jobti
                                UPDJobTi = 1
                            End If

                        Else
                            Cont.Organizations(0).Title = jobti
                            UPDJobTi = 1
                        End If

                    Else
                        If Cont.Organizations(0).Title <> "" And Cont.Organizations(0).Title IsNot Nothing Then
                            Cont.Organizations(0).Title = ""
                            UPDJobTi = 1
                        End If

                    End If

                    If comp IsNot Nothing And comp <> "" Then

                        If Cont.Organizations(0).Name IsNot Nothing And Cont.Organizations(0).Name <> "" Then
                            ' The company is compared exactly, without trimming the stored name. A
                            ' stored "Acme " against the input "Acme" therefore counts as a change
                            ' and is rewritten.
                            If Cont.Organizations(0).Name <> comp Then
                                Cont.Organizations(0).Name = comp
                                ' The label is changed only when the organization has no Rel. An
                                ' organization that carries a Rel keeps its own label.
                                If Cont.Organizations(0).Rel Is Nothing Then
                                    Cont.Organizations(0).Label = comp
                                End If

                                UPDJobTi = 1
                            End If

                        Else
                            ' When the stored name is empty, only the name is set here. The label
                            ' is left as it was.
                            Cont.Organizations(0).Name = comp
                            UPDJobTi = 1
                        End If

                    Else
                        ' An empty input clears the stored company name. The label changes only
                        ' through the job-title rule below.
                        If Cont.Organizations(0).Name <> "" And Cont.Organizations(0).Name IsNot Nothing Then
                            Cont.Organizations(0).Name = ""
                            UPDJobTi = 1
                        End If

                    End If

                    ' With no company but a job title, the title becomes the label, again only
                    ' when no Rel is set.
                    If UPDJobTi = 1 Then
                        ' comp = Nothing is a VB string comparison that treats Nothing as "", so
                        ' both tests here check for an empty company.
                        If comp = "" Or comp = Nothing Then
                            If jobti = "" Or jobti Is Nothing Then

                            Else
                                If Cont.Organizations(0).Rel Is Nothing Then
                                    Cont.Organizations(0).Label = jobti
                                End If
                            End If
                        End If
                        ' Organization changes join the single Update through UPD.
                        UPD = 1
                    End If

                Else

                    ' The contact has no organization, so a new one is filled from the inputs. If
                    ' both inputs are empty, nothing is added.
                    If jobti IsNot Nothing And jobti <> "" Then
                        If Org.Title <> jobti Then
                            Org.Title = jobti
                            UPDJobTi = 1
                        End If

                    End If
                    If comp IsNot Nothing And comp <> "" Then
                        If Org.Name <> comp Then
                            Org.Name = comp
                            Org.Label = comp
                            UPDJobTi = 1
                        End If
                    End If


                    ' A new organization gets the company as its label, or the job title when
                    ' there is no company.
                    If UPDJobTi = 1 Then
                        If comp = "" Or comp = Nothing Then
                            If jobti = "" Or jobti Is Nothing Then
                            Else
                                Org.Label = jobti
                            End If
                        End If
                        ' The new organization is attached only when it got a title or a company,
                        ' so an empty record never gives the contact an empty organization.
                        Cont.Organizations.Add(Org)
                        UPD = 1
                    End If

                End If

                If webpage <> "" And webpage IsNot Nothing Then

                    ' Every home-page website whose href differs from the input is removed. If one
                    ' already matches, no new entry is added. The loop runs backwards so RemoveAt
                    ' does not skip entries.
                    If Cont.ContactEntry.Websites.Count > 0 Then
                        Dim hpe = False
                        ' Example: home-page entries "a" and "b" with the input "b". The backward
                        ' loop sees "b" first and sets hpe, then removes "a". Nothing is added, so
                        ' one home-page entry remains.
                        For z As Integer = Cont.ContactEntry.Websites.Count - 1 To 0 Step -1

                            ' Rel is matched against the literal "home-page", the same value
                            ' written for new entries below.
                            If Cont.ContactEntry.Websites(z).Rel = "home-page" Then
                                If Cont.ContactEntry.Websites(z).Href <> webpage Then
                                    Cont.ContactEntry.Websites.RemoveAt(z)
                                    UPD = 1
                                Else
                                    hpe = True
                                End If

                            End If
                        Next z
                        If hpe = False Then
                            Dim Wbs As New Google.GData.Contacts.Website
                            Wbs.Href = webpage
                            Wbs.Rel = "home-page"
                            Cont.ContactEntry.Websites.Add(Wbs)
                            UPD = 1
                        End If

                    Else

                        ' The contact has no websites at all, so the home page is simply added.
                        Dim Wbs As New Google.GData.Contacts.Website
                        Wbs.Href = webpage
                        Wbs.Rel = "home-page"
                        Cont.ContactEntry.Websites.Add(Wbs)
                        UPD = 1
                    End If

                Else

                    ' An empty web page input removes every home-page entry. Websites with other
                    ' rels are kept.
                    If Cont.ContactEntry.Websites.Count > 0 Then

                        For z As Integer = Cont.ContactEntry.Websites.Count - 1 To 0 Step -1
                            If Cont.ContactEntry.Websites(z).Rel = "home-page" Then
                                Cont.ContactEntry.Websites.RemoveAt(z)
                                UPD = 1
                            End If
                        Next

                    End If

                End If

                ' An address already on the contact is left as is, whatever rel it carries. Email1
                ' is added with the #home rel, and Email2 and Email3 with #work.
                If Email1 <> "" And Email1 IsNot Nothing Then
                    ' email becomes True when any stored address equals the input exactly,
                    ' whatever its rel. Only then is the add skipped.
                    Dim email = False
                    For i As Integer = 0 To Cont.Emails.Count - 1
                        If Cont.Emails(i).Address = Email1 Then
                            email = True
                            Exit For
                        End If
                    Next

                    If email = False Then
                        Dim EM1 As New Google.GData.Extensions.EMail(Email1)
                        EM1.Rel = "http://schemas.google.com/g/2005#home"
                        Cont.Emails.Add(EM1)
                        UPD = 1
                    End If

                End If
                ' Email2 and Email3 repeat the same check. An address equal to Email1 is already
                ' on the contact by now and is not added a second time.
                If Email2 <> "" And Email2 IsNot Nothing Then
                    Dim email = False
                    For i As Integer = 0 To Cont.Emails.Count - 1
                        If Cont.Emails(i).Address = Email2 Then
                            email = True
                            Exit For
                        End If
                    Next

                    If email = False Then
                        Dim EM2 As New Google.GData.Extensions.EMail(Email2)
                        EM2.Rel = "http://schemas.google.com/g/2005#work"
                        Cont.Emails.Add(EM2)
                        UPD = 1
                    End If
                End If

                If Email3 <> "" And Email3 IsNot Nothing Then
                    Dim email = False
                    For i As Integer = 0 To Cont.Emails.Count - 1
                        If Cont.Emails(i).Address = Email3 Then
                            email = True
                            Exit For
                        End If
                    Next

                    If email = False Then
                        Dim EM3 As New Google.GData.Extensions.EMail(Email3)
                        EM3.Rel = "http://schemas.google.com/g/2005#work"
                        Cont.Emails.Add(EM3)
                        UPD = 1
                    End If
                End If

                ' VB treats Nothing as equal to "", so this also fires when the e-mail fields are
                ' Nothing.
                If Email1 = "" And Email2 = "" And Email3 = "" Then
                    If Cont.Emails.Count > 0 Then
                        Cont.Emails.Clear()
                        UPD = 1
                    End If
                End If

                ' After the adds above, every stored address that is not one of the three input
                ' e-mails is removed. The account ends up holding exactly the record's addresses,
                ' plus any that compare equal to an empty input. The loop runs backwards so
                ' RemoveAt does not shift entries that are still unvisited.
                If Cont.Emails.Count > 0 Then
                    ' Example: stored a, b and c, with Email1 "a", Email2 "d" and Email3 empty.
                    ' The adds above give a, b, c, d. This loop keeps d, removes c and b, and
                    ' keeps a, leaving a and d.
                    For i As Integer = Cont.Emails.Count - 1 To 0 Step -1
                        If Cont.Emails(i).Address = Email1 Or Cont.Emails(i).Address = Email2 Or Cont.Emails(i).Address = Email3 Then
                        Else
                            Cont.Emails.RemoveAt(i)
                            UPD = 1
                        End If
                    Next
                End If

                Dim UPDHAd As Integer = 0


                ' Only the first postal address with the #home rel is synced. If the contact has
                ' addresses but none marked #home, a new home entry is added instead.
                If Cont.PostalAddresses.Count > 0 Then

                    ' AdHomeIndx is read only when AdHome is True, so its default of 0 is never
                    ' used for a contact without a home entry.
                    Dim AdHome As Boolean = False
                    Dim AdHomeIndx As Integer
                    For z As Integer = 0 To Cont.PostalAddresses.Count - 1
                        ' When a home entry exists and every input field is empty, each part is
                        ' cleared below, but the entry itself stays on the contact.
                        If Cont.PostalAddresses(z).Rel = "http://schemas.google.com/g/2005#home" Then
                            AdHomeIndx = z
                            AdHome = True
                            Exit For
                        End If

                    Next

                    If AdHome = True Then

                        ' Formatted text for the home address, built from the input fields.
                        ' Example: street "12 Oak Rd", city "Springfield", state "IL", postcode
                        ' "62701", country "USA" gives "12 Oak Rd" CRLF "Springfield,IL 62701"
                        ' CRLF "USA". The middle CRLF is always added, so an all-empty address
                        ' still yields one CRLF. The post office box is not part of this text.
                        Dim NewAdd As String = ""
                        If HomeAddressStreet <> "" Then NewAdd = HomeAddressStreet & vbCrLf
                        If HomeAddressCity <> "" Then NewAdd = NewAdd & HomeAddressCity
                        If HomeAddressCity <> "" And HomeAddressState <> "" Then NewAdd = NewAdd & ","
                        If HomeAddressState <> "" Then NewAdd = NewAdd & HomeAddressState
                        ' The postcode is always preceded by a space, even with no city or state
                        ' before it. A record with only the postcode "62701" gives " 62701"
                        ' followed by one CRLF.
                        If HomeAddressPostalCode <> "" Then NewAdd = NewAdd & " " & HomeAddressPostalCode
                        NewAdd = NewAdd & vbCrLf
                        If HomeAddressCountry <> "" Then NewAdd = NewAdd & HomeAddressCountry

                        ' Every address part follows three cases. With input and stored part both
                        ' non-empty, they are compared normalized and the input is written on a
                        ' difference. With the stored part empty, the input is written. With the
                        ' input empty, a non-empty stored part is cleared to "". Parts that
                        ' already agree are never rewritten.
                        If HomeAddressStreet <> "" And HomeAddressStreet IsNot Nothing Then
                            If Cont.PostalAddresses(AdHomeIndx).Street <> "" And Cont.PostalAddresses(AdHomeIndx).Street IsNot Nothing Then
                                ' Comparisons ignore leading and trailing whitespace and CR
                                ' characters. A value that differs only in line endings or padding
                                ' is therefore not rewritten and does not by itself force an
                                ' update.
                                If Cont.PostalAddresses(AdHomeIndx).Street.TrimEnd().TrimStart().Replace(vbCr, "") <> HomeAddressStreet.TrimEnd().TrimStart().Replace(vbCr, "") Then
                                    Cont.PostalAddresses(AdHomeIndx).Street = HomeAddressStreet
                                    UPD = 1
                                End If
                            Else
                                Cont.PostalAddresses(AdHomeIndx).Street = HomeAddressStreet
                                UPD = 1
                            End If

                        Else
                            If Cont.PostalAddresses(AdHomeIndx).Street <> "" And Cont.PostalAddresses(AdHomeIndx).Street IsNot Nothing Then
                                Cont.PostalAddresses(AdHomeIndx).Street = ""
                                UPD = 1
                            End If
                        End If

                        ' The city follows the same three cases as the street.
                        If HomeAddressCity <> "" And HomeAddressCity IsNot Nothing Then
                            If Cont.PostalAddresses(AdHomeIndx).City <> "" And Cont.PostalAddresses(AdHomeIndx).City IsNot Nothing Then

                                If Cont.PostalAddresses(AdHomeIndx).City.TrimEnd().TrimStart().Replace(vbCr, "") <> HomeAddressCity.TrimEnd().TrimStart().Replace(vbCr, "") Then
                                    Cont.PostalAddresses(AdHomeIndx).City = HomeAddressCity
                                    UPD = 1
                                End If
                            Else
                                Cont.PostalAddresses(AdHomeIndx).City = HomeAddressCity
                                UPD = 1
                            End If



                        Else
                            If Cont.PostalAddresses(AdHomeIndx).City <> "" And Cont.PostalAddresses(AdHomeIndx).City IsNot Nothing Then
                                Cont.PostalAddresses(AdHomeIndx).City = ""
                                UPD = 1
                            End If


                        End If

                        ' The postcode is compared as text, so "01234" and "1234" count as
                        ' different values.
                        If HomeAddressPostalCode <> "" And HomeAddressPostalCode IsNot Nothing Then
                            If Cont.PostalAddresses(AdHomeIndx).Postcode <> "" And Cont.PostalAddresses(AdHomeIndx).Postcode IsNot Nothing Then
                                If Cont.PostalAddresses(AdHomeIndx).Postcode.TrimEnd().TrimStart().Replace(vbCr, "") <> HomeAddressPostalCode.TrimEnd().TrimStart().Replace(vbCr, "") Then
                                    Cont.PostalAddresses(AdHomeIndx).Postcode = HomeAddressPostalCode
                                    UPD = 1
                                End If
                            Else
                                Cont.PostalAddresses(AdHomeIndx).Postcode = HomeAddressPostalCode
                                UPD = 1
                            End If


                        Else
                            If Cont.PostalAddresses(AdHomeIndx).Postcode <> "" And Cont.PostalAddresses(AdHomeIndx).Postcode IsNot Nothing Then
                                Cont.PostalAddresses(AdHomeIndx).Postcode = ""
                                UPD = 1
                            End If

                        End If

                        ' The post office box is kept in step like the other parts. A change to it
                        ' alone still raises UPD and so rewrites the formatted text.
                        If HomeAddressPostOfficeBox <> "" And HomeAddressPostOfficeBox IsNot Nothing Then
                            If Cont.PostalAddresses(AdHomeIndx).Pobox <> "" And Cont.PostalAddresses(AdHomeIndx).Pobox IsNot Nothing Then

                                If Cont.PostalAddresses(AdHomeIndx).Pobox.TrimEnd().TrimStart().Replace(vbCr, "") <> HomeAddressPostOfficeBox.TrimEnd().TrimStart().Replace(vbCr, "") Then
                                    Cont.PostalAddresses(AdHomeIndx).Pobox = HomeAddressPostOfficeBox
                                    UPD = 1
                                End If
                            Else
                                Cont.PostalAddresses(AdHomeIndx).Pobox = HomeAddressPostOfficeBox
                                UPD = 1
                            End If


                        Else
                            If Cont.PostalAddresses(AdHomeIndx).Pobox <> "" And Cont.PostalAddresses(AdHomeIndx).Pobox IsNot Nothing Then
                                Cont.PostalAddresses(AdHomeIndx).Pobox = ""
                                UPD = 1
                            End If

                        End If

                        'Region / State
                        If HomeAddressState <> "" And HomeAddressState IsNot Nothing Then
                            ' The record's state is stored in the Region part of the address.
                            If Cont.PostalAddresses(AdHomeIndx).Region <> "" And Cont.PostalAddresses(AdHomeIndx).Region IsNot Nothing Then

                                If Cont.PostalAddresses(AdHomeIndx).Region.TrimEnd().TrimStart().Replace(vbCr, "") <> HomeAddressState.TrimEnd().TrimStart().Replace(vbCr, "") Then
                                    Cont.PostalAddresses(AdHomeIndx).Region = HomeAddressState
                                    UPD = 1
                                End If
                            Else
                                Cont.PostalAddresses(AdHomeIndx).Region = HomeAddressState
                                UPD = 1
                            End If


                        Else
                            If Cont.PostalAddresses(AdHomeIndx).Region <> "" And Cont.PostalAddresses(AdHomeIndx).Region IsNot Nothing Then
                                Cont.PostalAddresses(AdHomeIndx).Region = ""
                                UPD = 1
                            End If

                        End If

                        ' The country is also the last line of the formatted text built above.
                        If HomeAddressCountry <> "" And HomeAddressCountry IsNot Nothing Then

                            If Cont.PostalAddresses(AdHomeIndx).Country <> "" And Cont.PostalAddresses(AdHomeIndx).Country IsNot Nothing Then

                                If Cont.PostalAddresses(AdHomeIndx).Country.TrimEnd().TrimStart().Replace(vbCr, "") <> HomeAddressCountry.TrimEnd().TrimStart().Replace(vbCr, "") Then
                                    Cont.PostalAddresses(AdHomeIndx).Country = HomeAddressCountry
                                    UPD = 1
                                End If
                            Else
                                Cont.PostalAddresses(AdHomeIndx).Country = HomeAddressCountry
                                UPD = 1
                            End If


                        Else
                            If Cont.PostalAddresses(AdHomeIndx).Country <> "" And Cont.PostalAddresses(AdHomeIndx).Country IsNot Nothing Then
                                Cont.PostalAddresses(AdHomeIndx).Country = ""
                                UPD = 1
                            End If

                        End If


                        ' UPD also carries changes from earlier fields such as name, notes or
                        ' e-mail. So the formatted address is rewritten whenever anything on the
                        ' contact has changed so far, not only the home parts.
                        If UPD = 1 Then
                            ' The formatted text is built from the input fields, not from the
                            ' stored parts. After an update it reflects the record even where a
                            ' stored part was kept because it matched after trimming.
                            Cont.PostalAddresses(AdHomeIndx).FormattedAddress = NewAdd
                        End If

                    Else

                        ' The contact has addresses but none with the #home rel. The existing ones
                        ' are left alone, and a new home entry is built from the non-empty inputs.
                        Dim ADS As New Google.GData.Extensions.StructuredPostalAddress

                        ' Sval becomes 1 as soon as any part is filled. With all six inputs empty,
                        ' nothing is added and UPD is left as it was.
                        Dim Sval As Integer = 0

                        If HomeAddressStreet <> "" And HomeAddressStreet IsNot Nothing Then
                            ADS.Street = HomeAddressStreet
                            Sval = 1
                        End If
                        If HomeAddressCity <> "" And HomeAddressCity IsNot Nothing Then
                            ADS.City = HomeAddressCity
                            Sval = 1
                        End If
                        If HomeAddressPostalCode <> "" And HomeAddressPostalCode IsNot Nothing Then
                            ADS.Postcode = HomeAddressPostalCode
                            Sval = 1
                        End If
                        If HomeAddressPostOfficeBox <> "" And HomeAddressPostOfficeBox IsNot Nothing Then
                            ADS.Pobox = HomeAddressPostOfficeBox
                            Sval = 1
                        End If
                        If HomeAddressState <> "" And HomeAddressState IsNot Nothing Then
                            ADS.Region = HomeAddressState
                            Sval = 1
                        End If
                        If HomeAddressCountry <> "" And HomeAddressCountry IsNot Nothing Then
                            ADS.Country = HomeAddressCountry
                            Sval = 1
                        End If
                        If Sval = 1 Then
                            ADS.Rel = "http://schemas.google.com/g/2005#home"
                            Cont.PostalAddresses.Add(ADS)
                            UPD = 1
                        End If
                    End If
                Else
                    'Insert Home Address Here!

                    Dim ADS As New Google.GData.Extensions.StructuredPostalAddress

                    ' The contact has no postal addresses at all. The home entry is built the same
                    ' way, and nothing is added if every home field is empty.
                    Dim Sval As Integer = 0

                    If HomeAddressStreet <> "" And HomeAddressStreet IsNot Nothing Then
                        ADS.Street = HomeAddressStreet
                        Sval = 1
                    End If
                    If HomeAddressCity <> "" And HomeAddressCity IsNot Nothing Then
                        ADS.City = HomeAddressCity
                        Sval = 1
                    End If
                    If HomeAddressPostalCode <> "" And HomeAddressPostalCode IsNot Nothing Then
                        ADS.Postcode = HomeAddressPostalCode
                        Sval = 1
                    End If
                    If HomeAddressPostOfficeBox <> "" And HomeAddressPostOfficeBox IsNot Nothing Then
                        ADS.Pobox = HomeAddressPostOfficeBox
                        Sval = 1
                    End If
                    If HomeAddressState <> "" And HomeAddressState IsNot Nothing Then
                        ADS.Region = HomeAddressState
                        Sval = 1
                    End If
                    If HomeAddressCountry <> "" And HomeAddressCountry IsNot Nothing Then
                        ADS.Country = HomeAddressCountry
                        Sval = 1
                    End If
                    If Sval = 1 Then
                        ADS.Rel = "http://schemas.google.com/g/2005#home"

                        Cont.PostalAddresses.Add(ADS)
                        UPD = 1
                    End If



                End If

                ' This count includes a home address just added above. The no-address branch below
                ' is reached only when the contact had no addresses and the record had no home
                ' fields.
                If Cont.PostalAddresses.Count > 0 Then
                    ' This scan runs over the list as it stands now. A home entry just added is
                    ' seen, but with its #home rel it is never taken for the work address.
                    Dim AdWork As Boolean = False
                    Dim AdWorkIndx As Integer

                    For z As Integer = 0 To Cont.PostalAddresses.Count - 1

                        ' Only the first #work address is synced, in the same way as the home
                        ' address.
                        If Cont.PostalAddresses(z).Rel = "http://schemas.google.com/g/2005#work" Then
                            AdWorkIndx = z
                            AdWork = True
                            Exit For

                        End If

                    Next

                    If AdWork = True Then

                        ' The same layout as the home text. Example: city "Berlin", postcode
                        ' "10115", no street or state, country "Germany" gives "Berlin 10115",
                        ' CRLF, "Germany", with no street line and no comma.
                        Dim NewAdd As String = ""
                        If BusinessAddressStreet <> "" Then NewAdd = BusinessAddressStreet & vbCrLf
                        If BusinessAddressCity <> "" Then NewAdd = NewAdd & BusinessAddressCity
                        If BusinessAddressCity <> "" And BusinessAddressState <> "" Then NewAdd = NewAdd & ","
                        If BusinessAddressState <> "" Then NewAdd = NewAdd & BusinessAddressState
                        If BusinessAddressPostalCode <> "" Then NewAdd = NewAdd & " " & BusinessAddressPostalCode
                        NewAdd = NewAdd & vbCrLf
                        If BusinessAddressCountry <> "" Then NewAdd = NewAdd & BusinessAddressCountry
                        ' The business parts follow the same three cases as the home parts.
                        ' Normalized text is compared, an empty stored part is filled, or a stored
                        ' part is cleared when the input is empty.
                        If BusinessAddressStreet <> "" And BusinessAddressStreet IsNot Nothing Then
                            If Cont.PostalAddresses(AdWorkIndx).Street <> "" And Cont.PostalAddresses(AdWorkIndx).Street IsNot Nothing Then
                                If Cont.PostalAddresses(AdWorkIndx).Street.TrimStart().TrimEnd().Replace(vbCr, "") <> BusinessAddressStreet.TrimStart().TrimEnd().Replace(vbCr, "") Then
                                    Cont.PostalAddresses(AdWorkIndx).Street = BusinessAddressStreet
                                    UPD = 1
                                End If
                            Else
                                Cont.PostalAddresses(AdWorkIndx).Street = BusinessAddressStreet
                                UPD = 1
                            End If


                        Else
                            If Cont.PostalAddresses(AdWorkIndx).Street <> "" And Cont.PostalAddresses(AdWorkIndx).Street IsNot Nothing Then
                                Cont.PostalAddresses(AdWorkIndx).Street = ""
                                UPD = 1
                            End If

                        End If

                        If BusinessAddressCity <> "" And BusinessAddressCity IsNot Nothing Then
                            If Cont.PostalAddresses(AdWorkIndx).City <> "" And Cont.PostalAddresses(AdWorkIndx).City IsNot Nothing Then

                                If Cont.PostalAddresses(AdWorkIndx).City.TrimEnd().TrimStart().Replace(vbCr, "") <> BusinessAddressCity.TrimEnd().TrimStart().Replace(vbCr, "") Then
                                    Cont.PostalAddresses(AdWorkIndx).City = BusinessAddressCity
                                    UPD = 1
                                End If
                            Else
                                Cont.PostalAddresses(AdWorkIndx).City = BusinessAddressCity
                                UPD = 1
                            End If


                        Else
                            If Cont.PostalAddresses(AdWorkIndx).City <> "" And Cont.PostalAddresses(AdWorkIndx).City IsNot Nothing Then
                                Cont.PostalAddresses(AdWorkIndx).City = ""
                                UPD = 1
                            End If

                        End If
                        If BusinessAddressPostalCode <> "" And BusinessAddressPostalCode IsNot Nothing Then
                            If Cont.PostalAddresses(AdWorkIndx).Postcode <> "" And Cont.PostalAddresses(AdWorkIndx).Postcode IsNot Nothing Then

                                If Cont.PostalAddresses(AdWorkIndx).Postcode.TrimEnd().TrimStart().Replace(vbCr, "") <> BusinessAddressPostalCode.TrimEnd().TrimStart().Replace(vbCr, "") Then
                                    Cont.PostalAddresses(AdWorkIndx).Postcode = BusinessAddressPostalCode
                                    UPD = 1
                                End If

                            Else
                                Cont.PostalAddresses(AdWorkIndx).Postcode = BusinessAddressPostalCode
                                UPD = 1
                            End If


                        Else
                            If Cont.PostalAddresses(AdWorkIndx).Postcode <> "" And Cont.PostalAddresses(AdWorkIndx).Postcode IsNot Nothing Then
                                Cont.PostalAddresses(AdWorkIndx).Postcode = ""
                                UPD = 1
                            End If

                        End If

                        If BusinessAddressPostOfficeBox <> "" And BusinessAddressPostOfficeBox IsNot Nothing Then
                            If Cont.PostalAddresses(AdWorkIndx).Pobox <> "" And Cont.PostalAddresses(AdWorkIndx).Pobox IsNot Nothing Then
                                If Cont.PostalAddresses(AdWorkIndx).Pobox.TrimEnd().TrimStart().Replace(vbCr, "") <> BusinessAddressPostOfficeBox.TrimEnd().TrimStart().Replace(vbCr, "") Then
                                    Cont.PostalAddresses(AdWorkIndx).Pobox = BusinessAddressPostOfficeBox
                                    UPD = 1
                                End If

                            Else
                                Cont.PostalAddresses(AdWorkIndx).Pobox = BusinessAddressPostOfficeBox
                                UPD = 1
                            End If


                        Else
                            If Cont.PostalAddresses(AdWorkIndx).Pobox <> "" And Cont.PostalAddresses(AdWorkIndx).Pobox IsNot Nothing Then
                                Cont.PostalAddresses(AdWorkIndx).Pobox = ""
                                UPD = 1
                            End If

                        End If
                        'Region / State

                        If BusinessAddressState <> "" And BusinessAddressState IsNot Nothing Then
                            ' The business state also goes to Region, as for the home address.
                            If Cont.PostalAddresses(AdWorkIndx).Region <> "" And Cont.PostalAddresses(AdWorkIndx).Region IsNot Nothing Then
                                If Cont.PostalAddresses(AdWorkIndx).Region.TrimEnd().TrimStart().Replace(vbCr, "") <> BusinessAddressState.TrimEnd().TrimStart().Replace(vbCr, "") Then
                                    Cont.PostalAddresses(AdWorkIndx).Region = BusinessAddressState
                                    UPD = 1
                                End If

                            Else
                                Cont.PostalAddresses(AdWorkIndx).Region = BusinessAddressState
                                UPD = 1
                            End If


                        Else
                            If Cont.PostalAddresses(AdWorkIndx).Region <> "" And Cont.PostalAddresses(AdWorkIndx).Region IsNot Nothing Then
                                Cont.PostalAddresses(AdWorkIndx).Region = ""
                                UPD = 1
                            End If

                        End If

                        If BusinessAddressCountry <> "" And BusinessAddressCountry IsNot Nothing Then
                            If Cont.PostalAddresses(AdWorkIndx).Country <> "" And Cont.PostalAddresses(AdWorkIndx).Country IsNot Nothing Then
                                If Cont.PostalAddresses(AdWorkIndx).Country.TrimEnd().TrimStart().Replace(vbCr, "") <> BusinessAddressCountry.TrimEnd().TrimStart().Replace(vbCr, "") Then
                                    Cont.PostalAddresses(AdWorkIndx).Country = BusinessAddressCountry
                                    UPD = 1
                                End If

                            Else
                                Cont.PostalAddresses(AdWorkIndx).Country = BusinessAddressCountry
                                UPD = 1
                            End If


                        Else
                            If Cont.PostalAddresses(AdWorkIndx).Country <> "" And Cont.PostalAddresses(AdWorkIndx).Country IsNot Nothing Then
                                Cont.PostalAddresses(AdWorkIndx).Country = ""
                                UPD = 1
                            End If

                        End If

                        ' As with the home address, UPD includes every change made so far,
                        ' including the home address section above.
                        If UPD = 1 Then
                            ' The work entry gets its own formatted text, built from the business
                            ' inputs only.
                            Cont.PostalAddresses(AdWorkIndx).FormattedAddress = NewAdd
                        End If

                    Else

                        ' Addresses exist but none has the #work rel. A new work entry is built
                        ' from the non-empty business fields, and the existing addresses are left
                        ' as they are.
                        Dim adw As New Google.GData.Extensions.StructuredPostalAddress
                        Dim sval As Integer = 0
                        If BusinessAddressStreet IsNot Nothing And BusinessAddressStreet <> "" Then
                            adw.Street = BusinessAddressStreet
                            sval = 1
                        End If

                        If BusinessAddressCity IsNot Nothing And BusinessAddressCity <> "" Then
                            adw.City = BusinessAddressCity
                            sval = 1
                        End If

                        If BusinessAddressPostalCode IsNot Nothing And BusinessAddressPostalCode <> "" Then
                            adw.Postcode = BusinessAddressPostalCode
                            sval = 1
                        End If

                        If BusinessAddressPostOfficeBox IsNot Nothing And BusinessAddressPostOfficeBox <> "" Then
                            adw.Pobox = BusinessAddressPostOfficeBox
                            sval = 1
                        End If

                        If BusinessAddressState IsNot Nothing And BusinessAddressState <> "" Then
                            adw.Region = BusinessAddressState
                            sval = 1
                        End If
                        If BusinessAddressCountry IsNot Nothing And BusinessAddressCountry <> "" Then
                            adw.Country = BusinessAddressCountry
                            sval = 1
                        End If

                        If sval = 1 Then
                            adw.Rel = "http://schemas.google.com/g/2005#work"
                            Cont.PostalAddresses.Add(adw)
                            UPD = 1
                        End If


                    End If
                    Else
                        'Insert work address because no address exists
                        Dim adw As New Google.GData.Extensions.StructuredPostalAddress
                        ' Reached only when the contact still has no addresses after the home
                        ' section. The work entry is built the same way as above.
                        Dim sval As Integer = 0
                        If BusinessAddressStreet IsNot Nothing And BusinessAddressStreet <> "" Then
                            adw.Street = BusinessAddressStreet
                            sval = 1
                        End If

                        If BusinessAddressCity IsNot Nothing And BusinessAddressCity <> "" Then
                            adw.City = BusinessAddressCity
                            sval = 1
                        End If

                        If BusinessAddressPostalCode IsNot Nothing And BusinessAddressPostalCode <> "" Then
                            adw.Postcode = BusinessAddressPostalCode
                            sval = 1
                        End If

                        If BusinessAddressPostOfficeBox IsNot Nothing And BusinessAddressPostOfficeBox <> "" Then
                            adw.Pobox = BusinessAddressPostOfficeBox
                            sval = 1
                        End If

                        If BusinessAddressState IsNot Nothing And BusinessAddressState <> "" Then
                            adw.Region = BusinessAddressState
                            sval = 1
                        End If
                        If BusinessAddressCountry IsNot Nothing And BusinessAddressCountry <> "" Then
                            adw.Country = BusinessAddressCountry
                            sval = 1
                        End If

                        If sval = 1 Then
                            adw.Rel = "http://schemas.google.com/g/2005#work"
                            Cont.PostalAddresses.Add(adw)
                            UPD = 1
                        End If

                    End If


                    ' Only the first #mobile number is compared and overwritten. An empty input
                    ' removes that first one, so any further mobile numbers stay.
                    If MobileNumber <> "" And MobileNumber IsNot Nothing Then
                    ' TelMob records whether a #mobile number exists and ITelMob records its
                    ' position.
                    Dim TelMob As Boolean = False
                    Dim ITelMob As Integer

                    ' The scan exits at the first #mobile entry, so later mobile entries are never
                    ' looked at. ITelMob is read only when TelMob is True.
                    For h As Integer = 0 To Cont.Phonenumbers.Count - 1

                        If Cont.Phonenumbers(h).Rel = "http://schemas.google.com/g/2005#mobile" Then
                            TelMob = True

                            ITelMob = h
                            Exit For
                        End If
                    Next

                    If TelMob = True Then
                        ' The number is compared exactly. The input was already trimmed above, so
                        ' padding on the input side cannot by itself cause a rewrite.
                        If Cont.Phonenumbers(ITelMob).Value <> MobileNumber Then
                            Cont.Phonenumbers(ITelMob).Value = MobileNumber
                            UPD = 1
                        End If

                    Else


                        Dim Phm As New Google.GData.Extensions.PhoneNumber
                        Phm.Value = MobileNumber
                        Phm.Rel = "http://schemas.google.com/g/2005#mobile"
                        Cont.Phonenumbers.Add(Phm)
                        UPD = 1

                    End If
                    Else

                        'Mobile not  Assigned
                        Dim TelMob As Boolean = False
                        Dim ITelMob As Integer
                        For h As Integer = 0 To Cont.Phonenumbers.Count - 1
                            If Cont.Phonenumbers(h).Rel = "http://schemas.google.com/g/2005#mobile" Then
                                TelMob = True
                                ITelMob = h
                                Exit For
                            End If
                        Next

                        If TelMob = True Then
                            Cont.Phonenumbers.RemoveAt(ITelMob)
                            UPD = 1
                        End If
                    End If


                ' An empty Home 1 takes Home 2's number, as Gmail has no empty first home number.
                If Home1Telephone = "" Then
                    ' Example: Home1 empty and Home2 "555 0100" gives Home1 "555 0100" and Home2
                    ' empty. VB treats Nothing as "" here, so a Home1 of Nothing is shifted as
                    ' well.
                    Home1Telephone = Home2Telephone
                    Home2Telephone = ""
                End If
                ' Home1 maps to the first phone entry whose rel is #home. Its value is overwritten
                ' in place when it differs, or a new #home entry is appended.
                If Home1Telephone <> "" And Home1Telephone IsNot Nothing Then
                    Dim tlh1 As Boolean = False
                    Dim Itlh1 As Integer

                    For h As Integer = 0 To Cont.Phonenumbers.Count - 1
                        If Cont.Phonenumbers(h).Rel = "http://schemas.google.com/g/2005#home" Then
                            tlh1 = True
                            Itlh1 = h
                            Exit For
                        End If
                    Next

                            ' Example: phones #mobile "1", #home "2" and #home "3" with Home1 "9".
                            ' The scan stopped at position 1, and only that entry's value becomes
                            ' "9".
                            If tlh1 = True Then
                        If Cont.Phonenumbers(Itlh1).Value <> Home1Telephone Then
                            Cont.Phonenumbers(Itlh1).Value = Home1Telephone
                            UPD = 1
                        End If
                    Else

                        Dim Phh1 As New Google.GData.Extensions.PhoneNumber
                        Phh1.Value = Home1Telephone
                        Phh1.Rel = "http://schemas.google.com/g/2005#home"
                        Cont.Phonenumbers.Add(Phh1)
                        UPD = 1

                            End If
                        Else
                            'Home1 Telephone Not Assigned
                            Dim tlh1 As Boolean = False
                    ' Because of the shift above, Home1 can be empty here only when Home2 was
                    ' empty too. The first #home entry is then removed.
                    Dim Itlh1 As Integer
                    For h As Integer = 0 To Cont.Phonenumbers.Count - 1
                        If Cont.Phonenumbers(h).Rel = "http://schemas.google.com/g/2005#home" Then
                            tlh1 = True

                                Itlh1 = h

                                Exit For
                            End If
                        Next

                        If tlh1 = True Then

                        Cont.Phonenumbers.RemoveAt(Itlh1)
                        UPD = 1
                    End If
                    End If

                ' Home2Telephone maps to the second phone entry with the #home rel, counted in
                ' list order after Home1 is handled.
                If Home2Telephone <> "" And Home2Telephone IsNot Nothing Then
                    Dim tlh1 As Boolean = False
                    Dim Itlh1 As Integer
                        ' relCount counts #home entries in list order, and the scan stops at the
                        ' second one, which is the slot for Home2.
                        Dim relCount As Integer = 0
                        For h As Integer = 0 To Cont.Phonenumbers.Count - 1

                        If Cont.Phonenumbers(h).Rel = "http://schemas.google.com/g/2005#home" Then
                            relCount = relCount + 1
                            If relCount = 2 Then
                                tlh1 = True
                                Itlh1 = h
                                Exit For

                            End If
                        End If
                    Next


                    If tlh1 = True Then

                        ' An existing second #home entry is overwritten only when its value
                        ' differs.
                        If Cont.Phonenumbers(Itlh1).Value <> Home2Telephone Then
                            Cont.Phonenumbers(Itlh1).Value = Home2Telephone
                            UPD = 1
                        End If
                    Else

                        Dim Phh2 As New Google.GData.Extensions.PhoneNumber
                        Phh2.Value = Home2Telephone
                        Phh2.Rel = "http://schemas.google.com/g/2005#home"
                        Cont.Phonenumbers.Add(Phh2)
                        ' Appending here places the value after any existing #home numbers. A
                        ' contact that had none would get this as its only home number, and the
                        ' next run would read it as Home1.
                        UPD = 1
                    End If
                Else
                        'Home 2 Telephone Not Assign
                        Dim tlh1 As Boolean = False
                    ' With no Home2 input, the second #home entry, if any, is removed. It is
                    ' counted on the list as already edited by the Home1 step.
                    Dim Itlh1 As Integer
                        Dim relCount As Integer = 0
                        For h As Integer = 0 To Cont.Phonenumbers.Count - 1

                        If Cont.Phonenumbers(h).Rel = "http://schemas.google.com/g/2005#home" Then
                            relCount = relCount + 1
                            If relCount = 2 Then
                                tlh1 = True
                                Itlh1 = h
                                Exit For
                            End If
                        End If
                    Next


                    If tlh1 = True Then
                        Cont.Phonenumbers.RemoveAt(Itlh1)
                        UPD = 1
                    End If
                    End If

                ' An empty Work 1 takes Work 2's number, as Gmail has no empty first work number.
                If Business1Telephone = "" Then
                    ' Example: Work1 empty and Work2 "555 0200" gives Work1 "555 0200" and Work2
                    ' empty. Nothing is shifted in the same way as for the home numbers.
                    Business1Telephone = Business2Telephone
                    Business2Telephone = ""
                End If
                ' Business1 and Business2 work the same way as Home1 and Home2. They use the first
                ' and second numbers with the #work rel, in that order.
                If Business1Telephone <> "" And Business1Telephone IsNot Nothing Then
                    ' tlw1 and Itlw1 locate the first #work number, which is the slot for
                    ' Business1.
                    Dim tlw1 As Boolean = False
                    Dim Itlw1 As Integer

                    For h As Integer = 0 To Cont.Phonenumbers.Count - 1
                        If Cont.Phonenumbers(h).Rel = "http://schemas.google.com/g/2005#work" Then
                            tlw1 = True
                            Itlw1 = h
                            Exit For
                        End If
                    Next


                    If tlw1 = True Then

                        If Cont.Phonenumbers(Itlw1).Value <> Business1Telephone Then
                            Cont.Phonenumbers(Itlw1).Value = Business1Telephone
                            UPD = 1
                        End If
                    Else

                        Dim Phw1 As New Google.GData.Extensions.PhoneNumber
                        Phw1.Value = Business1Telephone
                        Phw1.Rel = "http://schemas.google.com/g/2005#work"
                        Cont.Phonenumbers.Add(Phw1)
                        UPD = 1

                    End If
                Else
                        'Business 1 Telephone not Assigned

                        Dim tlw1 As Boolean = False
                    ' Because of the shift, both work inputs are empty here, and the first #work
                    ' entry is removed.
                    Dim Itlw1 As Integer

                    For h As Integer = 0 To Cont.Phonenumbers.Count - 1
                        If Cont.Phonenumbers(h).Rel = "http://schemas.google.com/g/2005#work" Then
                            tlw1 = True
                            Itlw1 = h
                            Exit For
                        End If
                    Next


                    If tlw1 = True Then
                        Cont.Phonenumbers.RemoveAt(Itlw1)
                        UPD = 1
                    End If
                    End If


                ' This takes the second #work number. If only one exists, a new #work entry is
                ' added, and it becomes the second.
                If Business2Telephone <> "" And Business2Telephone IsNot Nothing Then
                    Dim tlw2 As Boolean = False
                    Dim Itlw2 As Integer

                    Dim relCount As Integer = 0
                    For h As Integer = 0 To Cont.Phonenumbers.Count - 1

                        If Cont.Phonenumbers(h).Rel = "http://schemas.google.com/g/2005#work" Then
                            relCount = relCount + 1
                            If relCount = 2 Then
                                tlw2 = True
                                Itlw2 = h
                                Exit For
                            End If

                        End If
                    Next

                    If tlw2 = True Then

                        If Cont.Phonenumbers(Itlw2).Value <> Business2Telephone Then
                            Cont.Phonenumbers(Itlw2).Value = Business2Telephone
                            UPD = 1
                        End If
                    Else

                        Dim Phw2 As New Google.GData.Extensions.PhoneNumber
                        Phw2.Value = Business2Telephone
                        Phw2.Rel = "http://schemas.google.com/g/2005#work"
                        Cont.Phonenumbers.Add(Phw2)
                        UPD = 1

                    End If
                Else

                        'bussines 2 Telephone not Assigned
                        Dim tlw2 As Boolean = False
                    Dim Itlw2 As Integer

                    Dim relCount As Integer = 0
                    ' The removal uses the same count, so only the second #work entry goes. The
                    ' first stays as the Business1 step left it.
                    For h As Integer = 0 To Cont.Phonenumbers.Count - 1

                        If Cont.Phonenumbers(h).Rel = "http://schemas.google.com/g/2005#work" Then
                            relCount = relCount + 1
                            If relCount = 2 Then
                                tlw2 = True
                                Itlw2 = h
                                Exit For
                            End If

                        End If
                    Next

                    If tlw2 = True Then
                        Cont.Phonenumbers.RemoveAt(Itlw2)
                        UPD = 1
                    End If
                    End If


                ' Faxes use the #work_fax and #home_fax rels. Like the phones, only the first
                ' entry of each rel is synced or removed.
                If BusinessFax <> "" And BusinessFax IsNot Nothing Then
                    Dim fxw As Boolean = False
                    Dim Ifxw As Integer

                    For h As Integer = 0 To Cont.Phonenumbers.Count - 1
                        If Cont.Phonenumbers(h).Rel = "http://schemas.google.com/g/2005#work_fax" Then
                            fxw = True
                            Ifxw = h
                            Exit For
                        End If
                    Next


                    If fxw = True Then

                        ' The fax is compared exactly. Unlike the phones, it got no extra
                        ' TrimStart and TrimEnd pass above.
                        If Cont.Phonenumbers(Ifxw).Value <> BusinessFax Then
                            Cont.Phonenumbers(Ifxw).Value = BusinessFax
                            UPD = 1
                        End If
                    Else

                        Dim Fxw1 As New Google.GData.Extensions.PhoneNumber
                        Fxw1.Value = BusinessFax
                        Fxw1.Rel = "http://schemas.google.com/g/2005#work_fax"
                        Cont.Phonenumbers.Add(Fxw1)
                        UPD = 1

                    End If
                Else

                        'Business Fax not Assigned

                        Dim fxw As Boolean = False
                    Dim Ifxw As Integer

                    For h As Integer = 0 To Cont.Phonenumbers.Count - 1
                        If Cont.Phonenumbers(h).Rel = "http://schemas.google.com/g/2005#work_fax" Then
                            fxw = True
                            Ifxw = h
                            Exit For
                        End If
                    Next


                    If fxw = True Then
                        ' With no business fax input, only the first #work_fax entry is removed.
                        Cont.Phonenumbers.RemoveAt(Ifxw)
                        UPD = 1
                    End If
                    End If

                ' The home fax uses the same find, overwrite, add or remove steps with the
                ' #home_fax rel.
                If HomeFax <> "" And HomeFax IsNot Nothing Then
                    Dim fxhm As Boolean = False
                    Dim Ifxhm As Integer

                    For h As Integer = 0 To Cont.Phonenumbers.Count - 1

                        If Cont.Phonenumbers(h).Rel = "http://schemas.google.com/g/2005#home_fax" Then
                            fxhm = True
                            Ifxhm = h
                            Exit For
                        End If
                    Next


                    If fxhm = True Then

                        If Cont.Phonenumbers(Ifxhm).Value <> HomeFax Then
                            Cont.Phonenumbers(Ifxhm).Value = HomeFax
                            UPD = 1
                        End If
                    Else

                        Dim Fxhm1 As New Google.GData.Extensions.PhoneNumber
                        Fxhm1.Value = HomeFax
                        Fxhm1.Rel = "http://schemas.google.com/g/2005#home_fax"
                        Cont.Phonenumbers.Add(Fxhm1)
                        UPD = 1


                    End If
                Else
                        'Home Fax Not Assigned
                        Dim fxhm As Boolean = False
                    Dim Ifxhm As Integer

                    For h As Integer = 0 To Cont.Phonenumbers.Count - 1

                        If Cont.Phonenumbers(h).Rel = "http://schemas.google.com/g/2005#home_fax" Then
                            fxhm = True
                            Ifxhm = h
                            Exit For
                        End If
                    Next


                    If fxhm = True Then
                    Cont.Phonenumbers.RemoveAt(Ifxhm)
                    UPD = 1
                End If
                End If

                ' GWmttu marks whether the current group name is already among the known group
                ' titles.
                Dim GWmttu As Boolean = False
                ' Group sync happens only when CheckBox2 is checked, the same option that makes
                ' SyncRows fetch Gmail contacts by group. Without it, memberships are never
                ' touched.
                If CheckBox2.Checked = True Then
                    If Grpc <> "" And Grpc IsNot Nothing Then
                        Dim Grpsplit(1000) As String
                        ' The array returned by Split replaces the one dimensioned above, so the
                        ' number of group names is not limited by that size. Example:
                        ' "Family,Work" gives two names, each handled in turn.
                        Grpsplit = Grpc.Split(",")
                        For p As Integer = 0 To Grpsplit.Length - 1
                            GWmttu = False
                            ' Each comma-separated group name is trimmed and checked against the
                            ' first groupCount entries of groupTitles. An unknown name is created
                            ' through InsGroup, and GetGroups runs before FindRef so the new group
                            ' can be found.
                            For t As Integer = 0 To groupCount - 1
                                ' Both sides are trimmed, so " Work" matches the title "Work".
                                ' Otherwise the comparison is exact.
                                If Grpsplit(p).TrimStart.TrimEnd = groupTitles(t).TrimEnd.TrimStart Then
                                    GWmttu = True
                                    Exit For
                                End If
                            Next
                            If GWmttu <> True Then
                                InsGroup(Grpsplit(p))
                                ' GetGroups runs right after each new group, so the next name in
                                ' the list is checked against the refreshed titles too.
                                GetGroups()
                            End If

                            Dim Gtres As Boolean = False
                            ' Gtres becomes True when the contact already has a membership whose
                            ' href equals the looked-up group href after the rewrites.
                            For GrCnt As Integer = 0 To Cont.GroupMembership.Count - 1
                                ' The lookup compares against the group href with "/full" turned
                                ' into "/base" and "https" into "http". The href stored below
                                ' swaps only "/full" for "/base".
                                If Cont.GroupMembership(GrCnt).HRef = FindRef(Grpsplit(p)).Replace("/full", "/base").Replace("https", "http") Then
                                    Gtres = True
                                    Exit For
                                End If
                            Next

                            ' Memberships are only added, never removed, so groups that the record
                            ' no longer lists stay on the contact.
                            If Gtres = False Then
                                Dim Gmst As New Google.GData.Contacts.GroupMembership
                                Gmst.HRef = FindRef(Grpsplit(p)).Replace("/full", "/base")
                                Cont.GroupMembership.Add(Gmst)
                                UPD = 1
                            End If

                        Next

                    End If

                End If

                Dim upd_ok As Google.Contacts.Contact

                ' A WebException on the first Update gets one more attempt. A second failure, or
                ' any other exception, goes to the outer handler and is logged.
                If UPD = 1 Then
                    Try
                        ' The edited contact goes out here in one request, carrying every change
                        ' the sections above made.
                        upd_ok = Me.cr.Update(Cont)
                    Catch ex As WebException
                        upd_ok = Me.cr.Update(Cont)
                    End Try

                End If

                ' The counters are bumped after a successful match whether or not an update was
                ' sent. An exception anywhere above skips them.
                cnt_run = cnt_run + 1
                ' Sync resets both counters to zero at the start of a run and reports CNT_OK in
                ' its final message.
                CNT_OK = CNT_OK + 1
                ' fnm0 and p_nm are both a single space, so a matched record is counted once.
                If fnm0 <> p_nm Then
                    CNT_OK = CNT_OK + 1
                End If

            Catch ex As Exception
                ' The log names the failing record by its name parts. The update for this record
                ' is abandoned, and the caller goes on with the next row.
                WriteErrorLog("*******************************************************************")
                WriteErrorLog("Error at Updating Gmail Contact")
                WriteErrorLog(ex.Message)
                WriteErrorLog("Contact Fullname" & FullName)
                WriteErrorLog("Contact Firstname" & first)
                WriteErrorLog("Contact Middlename" & middle)
                WriteErrorLog("Contact Lastname" & last)
                WriteErrorLog("*******************************************************************")
            End Try

        End If

        If Contact_Found = False Then
            ' No existing entry matched, so a new contact is assembled in NC. If it receives any
            ' field, it is queued for the batch insert that SyncRows sends after all rows.
            Dim NC As New Google.Contacts.Contact
            ' lst names the last step reached, so the error log can show how far the new contact
            ' got before an exception.
            Dim lst As String = ""
            Try
                ' RT becomes 1 when any field is set on NC, and it decides below whether the
                ' contact is queued.
                Dim RT As Integer = 0

                ' In a single-line If, every statement after Then belongs to the condition,
                ' including the one after the colon. RT is therefore set only when the prefix has
                ' text.
                If pref IsNot Nothing And pref <> "" Then NC.Name.NamePrefix = pref : RT = 1
                lst = "pref"
                If suff IsNot Nothing And suff <> "" Then NC.Name.NameSuffix = suff : RT = 1
                lst = "suff"
                ' Name parts are set only when they hold text. An empty or missing part stays
                ' unset on the new contact.
                If first IsNot Nothing And first <> "" Then NC.Name.GivenName = first : RT = 1
                lst = "firstname"
                If middle IsNot Nothing And middle <> "" Then NC.Name.AdditionalName = middle : RT = 1
                lst = "middlename"
                If last IsNot Nothing And last <> "" Then NC.Name.FamilyName = last : RT = 1
                lst = "Lastname"
                ' The notes become the contact's content, but only when they hold text.
                If notes IsNot Nothing And notes <> "" Then NC.Content = notes : RT = 1
                lst = "Notes"

                Dim INSJb As Integer = 0
                Dim ORG As New Google.GData.Extensions.Organization

                ' The new organization gets the company as its label, or the job title when no
                ' company is given. This follows the same rule as the update path.
                If jobti <> "" And jobti IsNot Nothing Then ORG.Title = jobti : INSJb = 1
                lst = "Notes1"

                ' The company sets both the organization name and its label in this one
                ' single-line If.
                If comp <> "" And comp IsNot Nothing Then ORG.Name = comp : ORG.Label = comp : INSJb = 1
                lst = " Notes2"

                If INSJb = 1 Then
                    If comp = "" Or comp = Nothing Then
                        If jobti = "" Or jobti Is Nothing Then
                        Else
                            ORG.Label = jobti
                        End If
                    End If
                    lst = "Notes3"
                    ' The organization is attached only if a title or a company was set on it.
                    NC.Organizations.Add(ORG)
                    RT = 1
                End If
                lst = "CompanyName"


                If webpage <> "" And webpage IsNot Nothing Then

                    ' Any home-page entries already on NC are removed first, so the new contact
                    ' ends up with exactly one home-page website.
                    If NC.ContactEntry.Websites.Count > 0 Then

                        For z As Integer = NC.ContactEntry.Websites.Count - 1 To 0 Step -1

                            If NC.ContactEntry.Websites(z).Rel = "home-page" Then
                                NC.ContactEntry.Websites.RemoveAt(z)

                            End If
                        Next z
                        Dim Wbs As New Google.GData.Contacts.Website
                        Wbs.Href = webpage
                        Wbs.Rel = "home-page"
                        NC.ContactEntry.Websites.Add(Wbs)
                        RT = 1

                    Else

                        Dim Wbs As New Google.GData.Contacts.Website
                        Wbs.Href = webpage
                        Wbs.Rel = "home-page"
                        NC.ContactEntry.Websites.Add(Wbs)
                        RT = 1
                    End If


                End If
                lst = "Webpage"

                ' The rels match the update path: Email1 is #home, and Email2 and Email3 are
                ' #work. No duplicate check is made here, so the same address in two inputs gives
                ' two entries.
                If Email1 <> "" And Email1 IsNot Nothing Then
                    Dim EM1 As New Google.GData.Extensions.EMail(Email1)
                    EM1.Rel = "http://schemas.google.com/g/2005#home"

                    NC.Emails.Add(EM1)
                    RT = 1

                End If
                lst = "Email1"

                If Email2 <> "" And Email2 IsNot Nothing Then
                    Dim EM2 As New Google.GData.Extensions.EMail(Email2)
                    EM2.Rel = "http://schemas.google.com/g/2005#work"
                    NC.Emails.Add(EM2)
                    RT = 1
                End If
                lst = "Email2"

                If Email3 <> "" And Email3 IsNot Nothing Then
                    Dim EM3 As New Google.GData.Extensions.EMail(Email3)
                    EM3.Rel = "http://schemas.google.com/g/2005#work"
                    NC.Emails.Add(EM3)
                    RT = 1
                End If
                lst = "Email3"

                'PostalAddresses
                Dim HNewAdd As New Google.GData.Extensions.StructuredPostalAddress
                Dim Hstt As Integer = 0
                ' The home address gets only its structured parts. Unlike the update path, no
                ' formatted text is set here.
                If HomeAddressStreet IsNot Nothing And HomeAddressStreet <> "" Then
                    HNewAdd.Street = HomeAddressStreet
                    Hstt = 1
                End If
                If HomeAddressCity IsNot Nothing And HomeAddressCity <> "" Then
                    HNewAdd.City = HomeAddressCity
                    Hstt = 1
                End If
                If HomeAddressPostalCode IsNot Nothing And HomeAddressPostalCode <> "" Then
                    HNewAdd.Postcode = HomeAddressPostalCode
                    Hstt = 1
                End If

                If HomeAddressPostOfficeBox IsNot Nothing And HomeAddressPostOfficeBox <> "" Then
                    HNewAdd.Pobox = HomeAddressPostOfficeBox
                    Hstt = 1
                End If

                If HomeAddressState IsNot Nothing And HomeAddressState <> "" Then
                    HNewAdd.Region = HomeAddressState
                    Hstt = 1
                End If

                If HomeAddressCountry IsNot Nothing And HomeAddressCountry <> "" Then
                    HNewAdd.Country = HomeAddressCountry
                    Hstt = 1
                End If

                If Hstt = 1 Then
                    HNewAdd.Rel = "http://schemas.google.com/g/2005#home"
                    NC.PostalAddresses.Add(HNewAdd)
                    RT = 1
                End If
                lst = "HomeAddress"

                'Business Address
                Dim WrkStt As Integer = 0
                Dim WNewAdd As New Google.GData.Extensions.StructuredPostalAddress
                ' The work address is assembled the same way and added only if some business field
                ' has text.
                If BusinessAddressStreet IsNot Nothing And BusinessAddressStreet <> "" Then
                    WNewAdd.Street = BusinessAddressStreet
                    WrkStt = 1
                End If
                If BusinessAddressCity IsNot Nothing And BusinessAddressCity <> "" Then
                    WNewAdd.City = BusinessAddressCity
                    WrkStt = 1
                End If
                If BusinessAddressPostalCode IsNot Nothing And BusinessAddressPostalCode <> "" Then
                    WNewAdd.Postcode = BusinessAddressPostalCode
                    WrkStt = 1
                End If
                If BusinessAddressPostOfficeBox IsNot Nothing And BusinessAddressPostOfficeBox <> "" Then
                    WNewAdd.Pobox = BusinessAddressPostOfficeBox
                    WrkStt = 1
                End If
                If BusinessAddressState IsNot Nothing And BusinessAddressState <> "" Then
                    WNewAdd.Region = BusinessAddressState
                    WrkStt = 1
                End If
                If BusinessAddressCountry IsNot Nothing And BusinessAddressCountry <> "" Then
                    WNewAdd.Country = BusinessAddressCountry
                    WrkStt = 1
                End If
                If WrkStt = 1 Then
                    WNewAdd.Rel = "http://schemas.google.com/g/2005#work"
                    NC.PostalAddresses.Add(WNewAdd)
                    RT = 1
                End If
                lst = "BusinessAddress"

                ' New contacts get at most one number per input field. Home1 and Home2 are both
                ' stored with the #home rel, and Business1 and Business2 with #work, in that
                ' order, so a later run reads them back by position.
                If MobileNumber <> "" And MobileNumber IsNot Nothing Then
                    Dim ph0 As New Google.GData.Extensions.PhoneNumber
                    ph0.Value = MobileNumber
                    ph0.Rel = "http://schemas.google.com/g/2005#mobile"
                    NC.Phonenumbers.Add(ph0)
                    RT = 1
                End If
                lst = "MobileNumber"
                ' Home1 and Home2 were already shifted above. An empty Home1 with a Home2 value is
                ' therefore stored as the only #home number.
                If Home1Telephone <> "" And Home1Telephone IsNot Nothing Then
                    Dim ph1 As New Google.GData.Extensions.PhoneNumber

                    ph1.Value = Home1Telephone
                    ph1.Rel = "http://schemas.google.com/g/2005#home"
                    NC.Phonenumbers.Add(ph1)
                    RT = 1
                End If
                lst = "Home1 Telephone"
                If Home2Telephone <> "" And Home2Telephone IsNot Nothing Then
                    Dim ph2 As New Google.GData.Extensions.PhoneNumber
                    ph2.Value = Home2Telephone
                    ph2.Rel = "http://schemas.google.com/g/2005#home"
                    NC.Phonenumbers.Add(ph2)
                    RT = 1
                End If
                lst = "Home2 Telephone"

                If Business1Telephone <> "" And Business1Telephone IsNot Nothing Then
                    Dim ph3 As New Google.GData.Extensions.PhoneNumber
                    ph3.Value = Business1Telephone
                    ph3.Rel = "http://schemas.google.com/g/2005#work"
                    NC.Phonenumbers.Add(ph3)
                    RT = 1
                End If
                lst = "Business1 Telephone"
                If Business2Telephone <> "" And Business2Telephone IsNot Nothing Then
                    Dim ph4 As New Google.GData.Extensions.PhoneNumber
                    ph4.Value = Business2Telephone
                    ph4.Rel = "http://schemas.google.com/g/2005#work"
                    NC.Phonenumbers.Add(ph4)
                    RT = 1
                End If
                lst = "Business2 Telephone"

                If BusinessFax <> "" And BusinessFax IsNot Nothing Then
                    Dim ph5 As New Google.GData.Extensions.PhoneNumber
                    ph5.Value = BusinessFax
                    ph5.Rel = "http://schemas.google.com/g/2005#work_fax"
                    NC.Phonenumbers.Add(ph5)
                    RT = 1
                End If
                lst = "BusinessFax"

                If HomeFax <> "" And HomeFax IsNot Nothing Then
                    Dim ph6 As New Google.GData.Extensions.PhoneNumber
                    ph6.Value = HomeFax
                    ph6.Rel = "http://schemas.google.com/g/2005#home_fax"
                    NC.Phonenumbers.Add(ph6)
                    RT = 1
                End If
                lst = "HomeFax"

                Dim GW_mttu As Boolean = False
                ' Group handling matches the update path, except that memberships go straight onto
                ' the new contact.
                If CheckBox2.Checked = True Then
                    If Grpc <> "" And Grpc IsNot Nothing Then
                        Dim Grpsplit(1000) As String
                        Grpsplit = Grpc.Split(",")
                        For p As Integer = 0 To Grpsplit.Length - 1
                            GW_mttu = False
                            For t As Integer = 0 To groupCount - 1
                                If Grpsplit(p).TrimEnd.TrimStart = groupTitles(t).TrimStart.TrimEnd Then
                                    GW_mttu = True
                                    Exit For
                                End If
                            Next

                            If GW_mttu <> True Then
                                InsGroup(Grpsplit(p))
                                ' A newly created group is picked up by GetGroups before its href
                                ' is looked up for the membership below.
                                GetGroups()
                            End If
                            ' Unlike the update path, membership is added without checking for
                            ' duplicates. A group name listed twice in Grpc gives two identical
                            ' memberships.
                            Dim Gm As New Google.GData.Contacts.GroupMembership
                            Gm.HRef = FindRef(Grpsplit(p)).Replace("/full", "/base")
                            NC.GroupMembership.Add(Gm)
                            RT = 1
                        Next

                    End If
                End If
                ' lst reaches Groups only after every membership was added. A failure in InsGroup,
                ' GetGroups or FindRef leaves it at HomeFax.
                lst = "Groups"
                ' The full name is set without touching RT. A record whose only content is a full
                ' name is therefore not queued.
                NC.Name.FullName = FullName

                ' Only contacts with at least one field set are queued for the batch insert. Empty
                ' records are counted as done without being sent.
                If RT = 1 Then
                    ' The entry is marked as a batch insert operation so that newGmailContacts can
                    ' be sent as a single batch request.
                    NC.BatchData = New Google.GData.Client.GDataBatchEntryData("insert", Google.GData.Client.GDataBatchOperationType.insert)
                    ' The batch loop in SyncRows sends these in groups of at most 100. It counts
                    ' an entry only when the service answers with status 201, so queued contacts
                    ' are not counted here.
                    newGmailContacts.Add(NC)

                Else
                    ' A record with nothing to send is still counted as synchronized.
                    cnt_run = cnt_run + 1
                    CNT_OK = CNT_OK + 1
                End If
            Catch ex As SystemException
                ' Only exceptions derived from SystemException reach this handler, while the
                ' update path catches every Exception. Either way, the error is logged and the run
                ' continues with the next record.
                WriteErrorLog("*******************************************************************")
                WriteErrorLog("Error at Inserting New Gmail Contact")
                WriteErrorLog(ex.Message)
                WriteErrorLog("Contact Fullname" & FullName)
                WriteErrorLog("Contact Firstname" & first)
                WriteErrorLog("Contact Middlename" & middle)
                WriteErrorLog("Contact Lastname" & last)
                ' lst holds the last step that completed, so the step that failed is the one after
                ' it.
                WriteErrorLog("Last Inserted Field" & lst)
                WriteErrorLog("*******************************************************************")

            End Try

        End If
    End Sub

End Class
