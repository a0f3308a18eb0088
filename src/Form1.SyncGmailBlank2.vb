' Reconciles one desktop contact with the online contact list through the Google GData contacts
' library. It either edits a cached online contact or builds a new one. The match reads three
' caches at the same index (gmailCompanies, gmailFullNames and gmailContacts), so they must be
' filled and kept index-aligned before the call. The update path edits the matched Contact in
' place, one field group after another, raises a single shared change flag, and sends one Update
' through cr at the end. The create path builds a fresh Contact and appends it to newGmailContacts
' for a later batch insert. A group name missing from groupTitles is created with InsGroup, and
' the titles are reloaded with GetGroups, before FindRef supplies its membership reference.
Imports Google.GData.Client
Imports Google.GData.Contacts
Imports Google.GData.Extensions
Imports Google.Contacts
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Brings one desktop contact, keyed by company only, into the online contact list. When a
    ''' matching entry is found, every field passed here is made to match the desktop values: a
    ''' non-empty value is written, and an empty one clears or removes what the online entry holds.
    ''' Without a match, a new contact with the non-empty values is queued in newGmailContacts.
    ''' Group names in Grpc are comma separated. Errors that derive from SystemException inside the
    ''' two Try blocks are logged with WriteErrorLog, not raised.
    ''' </summary>
    Public Sub SyncGmailBlank2(ByVal HomeAddress As String, ByVal HomeAddressStreet As String, ByVal HomeAddressCity As String, ByVal HomeAddressPostalCode As String, ByVal HomeAddressPostOfficeBox As String, ByVal HomeAddressState As String, ByVal HomeAddressCountry As String, ByVal BusinessAddress As String, ByVal BusinessAddressStreet As String, ByVal BusinessAddressCity As String, ByVal BusinessAddressPostalCode As String, ByVal BusinessAddressPostOfficeBox As String, ByVal BusinessAddressState As String, ByVal BusinessAddressCountry As String, ByVal MobileNumber As String, ByVal Home1Telephone As String, ByVal Home2Telephone As String, ByVal Business1Telephone As String, ByVal Business2Telephone As String, ByVal HomeFax As String, ByVal BusinessFax As String, ByVal webpage As String, ByVal jobti As String, ByVal comp As String, ByVal notes As String, ByVal Grpc As String, ByVal Pht As String)
        ' Only the company search below sets blfound. Later it decides which of the two Try blocks
        ' does any work, so exactly one of them acts in a call that gets past the empty-company
        ' check.
        Dim blfound As Boolean
        Dim cid As Google.Contacts.Contact
        ' Every argument passes through TrimSp before anything else. All later empty checks,
        ' comparisons and written values therefore use the processed text, not the raw value the
        ' caller passed.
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

        ' Phone numbers also lose leading and trailing white space. The IsNot Nothing guard
        ' matters because TrimStart on Nothing would throw a NullReferenceException. That
        ' exception would occur outside either Try block and reach the caller.
        If Home1Telephone IsNot Nothing Then
            Home1Telephone = Home1Telephone.TrimStart.TrimEnd
        End If
        If Home2Telephone IsNot Nothing Then
            Home2Telephone = Home2Telephone.TrimStart.TrimEnd
        End If
        If Business1Telephone IsNot Nothing Then
            Business1Telephone = Business1Telephone.TrimStart.TrimEnd
        End If
        If Business2Telephone IsNot Nothing Then
            Business2Telephone = Business2Telephone.TrimStart.TrimEnd
        End If
        If MobileNumber IsNot Nothing Then
            MobileNumber = MobileNumber.TrimStart.TrimEnd
        End If
        ' VB's And evaluates both operands, yet this test does not throw when comp is Nothing. VB
        ' string comparison treats Nothing as equal to "", so comp <> "" is simply False. The same
        ' holds for every "X IsNot Nothing And X <> """ test in this method.
        If comp IsNot Nothing And comp <> "" Then
            comp = comp.TrimEnd.TrimStart
        End If
        If jobti IsNot Nothing And jobti <> "" Then
            jobti = jobti.TrimEnd.TrimStart
        End If
        ' When CheckBox2 is checked and ComboBox4 holds text, every branch replaces Grpc with that
        ' text, so the caller's group list is dropped. Example: Grpc "A,B" with ComboBox4 "C"
        ' gives Grpc "C". If ComboBox4 held "C,D", that text would later be split into two group
        ' names.
        If CheckBox2.Checked = True And ComboBox4.Text IsNot Nothing And ComboBox4.Text <> "" Then
            If Grpc IsNot Nothing Then
                If Not Grpc.Contains(ComboBox4.Text) Then
                    Grpc = ComboBox4.Text
                Else
                    Grpc = ComboBox4.Text
                End If
            Else
                Grpc = ComboBox4.Text
            End If

        End If

        ' entry is assigned only on a successful company match. It is read only inside the blfound
        ' path, where it always refers to gmailContacts at the matched index.
        Dim entry As Google.Contacts.Contact
        ' ct is the start index given to Array.IndexOf. It moves one past each rejected hit, so
        ' the search never returns the same index twice and the loop always ends.
        Dim ct As Integer = 0
        Dim lt As New Int32
        blfound = False
        ' Looks up the company in gmailCompanies and accepts a hit only where gmailFullNames at the
        ' same index is empty, so a cached entry that carries a name is never matched by company
        ' alone. After a rejected hit the search restarts one past it. Example: gmailCompanies holds
        ' comp at 3 and 7 and gmailFullNames(3) is "a". The first pass sets ct to 4, the second
        ' finds 7 and, if gmailFullNames(7) is empty, takes gmailContacts(7). Array.IndexOf returns
        ' -1 on a miss, which ends the loop with blfound still False.
        While comp <> "" And comp IsNot Nothing
            ' Array.IndexOf compares with the elements' Equals, so for strings the match is exact
            ' and case-sensitive. Example: comp "Acme" does not match a cached "ACME".
            lt = Array.IndexOf(gmailCompanies, comp, ct)
            If lt > 0 Then
                ' A full name of Nothing also counts as empty here, because VB string comparison
                ' treats Nothing as "".
                If gmailFullNames(lt) = "" Then
                    blfound = True
                    entry = gmailContacts(lt)
                    Exit While
                Else
                    ct = lt + 1
                End If
            Else
                Exit While
            End If
        End While
        ' This check runs after the search, because an empty company is never searched for. The
        ' method then logs and returns without touching any online contact, the queue or the
        ' counters.
        If comp = "" Or comp Is Nothing Then
            WriteErrorLog("Contact Failed due to no name and email and no Company in Outlook.")
            Exit Sub
        End If

        If comp.Contains("Test") Then

        End If

        ' First Try: the update path. Any SystemException thrown while editing or sending is
        ' caught below. When that happens, the counters that follow the Update call are skipped
        ' for this contact.
        Try

            If blfound = True Then
                ' nblsd is the change flag for the whole matched contact. Every field step that
                ' writes something sets it to 1, and Update is sent only when it is 1. The address
                ' steps also read it, so a change in an earlier step, such as the notes, causes a
                ' formatted address to be rebuilt as well.
                Dim nblsd As New Integer
                Dim modblsd As String = ""
                ' blchN tracks changes to the organization only. It decides whether a new
                ' organization is added, and it feeds nblsd.
                Dim blchN As Integer = 0
                Dim blback As Integer = 0
                ''''notes''''
                nblsd = 0
                ' Notes are compared after trimming both ends and removing every carriage return,
                ' so line-ending differences alone are not a change. Example: online "a" LF "b"
                ' and desktop "a" CR LF "b" compare equal, and nothing is written. When they do
                ' differ, the desktop notes are written as passed, carriage returns included.
                If notes IsNot Nothing And notes <> "" Then
                    If entry.Content IsNot Nothing And entry.Content <> "" Then
                        If entry.Content.TrimEnd.TrimStart.Replace(vbCr, "") <> notes.TrimEnd.TrimStart.Replace(vbCr, "") Then
                            entry.Content = notes
                            nblsd = 1
                        End If
                    Else
                        entry.Content = notes
                        nblsd = 1
                    End If
                Else
                    ' Empty desktop notes clear non-empty online content and mark the contact as
                    ' changed.
                    If entry.Content <> "" Then
                        entry.Content = ""
                        nblsd = 1
                    End If
                End If
                'end notes
                ''''Job Title''''
                blchN = 0
                ' organization is a fresh object. It is used only when the matched contact has no
                ' organization yet; otherwise it is left unused.
                Dim organization As New Google.GData.Extensions.Organization
                ' Only the first organization is compared and edited. Any further organizations on
                ' the contact stay as they are.
                If entry.ContactEntry.Organizations.Count > 0 Then
                    If jobti IsNot Nothing And jobti <> "" Then
                        ' Title and company are compared exactly, with no trimming or
                        ' carriage-return removal, unlike the notes and address parts.
                        If entry.Organizations(0).Title <> jobti Then
                            entry.Organizations(0).Title = jobti
                            blchN = 1
                        End If
                    Else
                        If entry.Organizations(0).Title <> "" And entry.Organizations(0).Title IsNot Nothing Then
                            entry.Organizations(0).Title = ""
                            blchN = 1
                        End If
                    End If
                    '''''Company''''
                    If comp IsNot Nothing And comp <> "" Then
                        ' A changed company goes into Name. It also goes into Label, but only when
                        ' the organization has no Rel, so an organization typed by Rel keeps its
                        ' type.
                        If Not entry.Organizations(0).Name = comp Then
                            entry.Organizations(0).Name = comp
                            If entry.Organizations(0).Rel Is Nothing Then
                                entry.Organizations(0).Label = comp
                            End If
                            blchN = 1
                        End If
                    Else
                        If entry.Organizations(0).Name <> "" And entry.Organizations(0).Name IsNot Nothing Then
                            entry.Organizations(0).Name = ""
                            blchN = 1
                        End If
                    End If
                    'End Company
                    If blchN = 1 Then
                        If comp = "" Or comp = Nothing Then
                            If jobti <> "" And jobti IsNot Nothing Then
                                If entry.Organizations(0).Rel Is Nothing Then
                                    entry.Organizations(0).Label = jobti
                                End If

                            End If
                        End If
                        ' Any change to title or company also marks the whole contact for Update.
                        nblsd = 1
                    End If
                Else
                    ' When the contact has no organization, a new one is filled from the non-empty
                    ' title and company. It is added only if at least one of them was set.
                    If jobti IsNot Nothing And jobti <> "" Then
                        If Not organization.Title = jobti Then
                            organization.Title = jobti
                            blchN = 1
                        End If
                    End If
                    If comp IsNot Nothing And comp <> "" Then
                        If Not organization.Name = comp Then
                            organization.Name = comp
                            organization.Label = comp
                            blchN = 1
                        End If
                    End If
                    If blchN = 1 Then
                        If comp = "" Or comp = Nothing Then
                            If jobti <> "" And jobti IsNot Nothing Then
                                organization.Label = jobti
                            End If
                        End If
                        entry.Organizations.Add(organization)
                        nblsd = 1
                    End If
                End If
                'End ob title
                ''''Webpage''''
                If webpage <> "" And webpage IsNot Nothing Then
                    If entry.ContactEntry.Websites.Count > 0 Then
                        Dim wbb As Boolean = False
                        For i As Integer = entry.ContactEntry.Websites.Count - 1 To 0 Step -1
                            If entry.ContactEntry.Websites(i).Rel = "home-page" Then
                                If entry.ContactEntry.Websites(i).Href <> webpage Then
                                    entry.ContactEntry.Websites.RemoveAt(i)
                                    nblsd = 1
                                Else
                                    wbb = True
                                End If
                            End If

                        Next
                        ' No home-page entry with the desktop URL survived the loop, so one is
                        ' added. Sites with any other Rel are never touched.
                        If wbb = False Then
                            Dim webs As New Google.GData.Contacts.Website
                            webs.Href = webpage
                            webs.Rel = "home-page"
                            entry.ContactEntry.Websites.Add(webs)
                            nblsd = 1
                        End If

                    Else
                        Dim webs As New Google.GData.Contacts.Website
                        webs.Href = webpage
                        webs.Rel = "home-page"
                        entry.ContactEntry.Websites.Add(webs)
                        nblsd = 1


                    End If
                Else
                    ' An empty desktop web page removes every home-page entry. The loop again
                    ' walks backwards so that removals keep the remaining indexes valid.
                    If entry.ContactEntry.Websites.Count > 0 Then
                        For i As Integer = entry.ContactEntry.Websites.Count - 1 To 0 Step -1
                            If entry.ContactEntry.Websites(i).Rel = "home-page" Then
                                entry.ContactEntry.Websites.RemoveAt(i)
                                nblsd = 1
                            End If

                        Next
                    End If
                End If

                'End Webpage
                '''''HOME ADDRESS''''
                Dim adid As Integer
                If entry.PostalAddresses.Count > 0 Then
                    Dim bla As Boolean = False

                    For i As Integer = 0 To entry.PostalAddresses.Count - 1
                        If entry.PostalAddresses(i).Rel = "http://schemas.google.com/g/2005#home" Then
                            adid = i
                            bla = True
                            Exit For
                        End If
                    Next
                    If bla = True Then
                        ' The formatted text is built in this order: Street and a line break;
                        ' City; a comma when both City and State exist; State; a space and the
                        ' postal code; a line break; Country. Example: "1 Main St", "Springfield",
                        ' "IL", "62701", "USA" give "1 Main St" CRLF "Springfield,IL 62701" CRLF
                        ' "USA". With every part empty, the result is a single CRLF.
                        Dim PostalAddress As String = ""

                        If HomeAddressStreet <> "" Then
                            PostalAddress = HomeAddressStreet + vbCrLf
                        End If
                        If HomeAddressCity <> "" Then
                            PostalAddress = PostalAddress + HomeAddressCity
                        End If
                        If HomeAddressCity <> "" And HomeAddressState <> "" Then
                            PostalAddress = PostalAddress + ","
                        End If
                        If HomeAddressState <> "" Then
                            PostalAddress = PostalAddress + HomeAddressState
                        End If
                        If HomeAddressPostalCode <> "" Then
                            PostalAddress = PostalAddress + " " + HomeAddressPostalCode
                        End If
                        PostalAddress = PostalAddress + vbCrLf
                        If HomeAddressCountry <> "" Then
                            PostalAddress = PostalAddress + HomeAddressCountry
                        End If
                        ' Each of the six parts follows one pattern. A non-empty desktop value
                        ' that differs after trimming and carriage-return removal overwrites the
                        ' online part. An empty online part is filled. An empty desktop value
                        ' clears a non-empty online part. The value written is always the desktop
                        ' text, not the trimmed comparison copy.
                        If HomeAddressStreet <> "" And HomeAddressStreet IsNot Nothing Then
                            If entry.PostalAddresses(adid).Street <> "" And entry.PostalAddresses(adid).Street IsNot Nothing Then
                                If entry.PostalAddresses(adid).Street.TrimEnd.TrimStart.Replace(vbCr, "") <> HomeAddressStreet.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                    entry.PostalAddresses(adid).Street = HomeAddressStreet
                                    nblsd = 1

                                End If
                            Else
                                entry.PostalAddresses(adid).Street = HomeAddressStreet
                                nblsd = 1
                            End If
                        Else
                            If entry.PostalAddresses(adid).Street <> "" And entry.PostalAddresses(adid).Street IsNot Nothing Then
                                entry.PostalAddresses(adid).Street = ""
                                nblsd = 1
                            End If
                        End If
                        If HomeAddressCity <> "" And HomeAddressCity IsNot Nothing Then
                            If entry.PostalAddresses(adid).City <> "" And entry.PostalAddresses(adid).City IsNot Nothing Then
                                If entry.PostalAddresses(adid).City.TrimEnd.TrimStart.Replace(vbCr, "") <> HomeAddressCity.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                    entry.PostalAddresses(adid).City = HomeAddressCity
                                    nblsd = 1
                                End If
                            Else
                                entry.PostalAddresses(adid).City = HomeAddressCity
                                nblsd = 1
                            End If
                        Else
                            If entry.PostalAddresses(adid).City <> "" And entry.PostalAddresses(adid).City IsNot Nothing Then
                                entry.PostalAddresses(adid).City = ""
                                nblsd = 1
                            End If
                        End If
                        If HomeAddressPostalCode <> "" And HomeAddressPostalCode IsNot Nothing Then
                            If entry.PostalAddresses(adid).Postcode <> "" And entry.PostalAddresses(adid).Postcode IsNot Nothing Then
                                If entry.PostalAddresses(adid).Postcode.TrimEnd.TrimStart.Replace(vbCr, "") <> HomeAddressPostalCode.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                    entry.PostalAddresses(adid).Postcode = HomeAddressPostalCode
                                    nblsd = 1

                                End If
                            Else
                                entry.PostalAddresses(adid).Postcode = HomeAddressPostalCode
                                nblsd = 1
                            End If
                        Else
                            If entry.PostalAddresses(adid).Postcode <> "" And entry.PostalAddresses(adid).Postcode IsNot Nothing Then
                                entry.PostalAddresses(adid).Postcode = ""
                                nblsd = 1
                            End If
                        End If
                        If HomeAddressPostOfficeBox <> "" And HomeAddressPostOfficeBox IsNot Nothing Then
                            If entry.PostalAddresses(adid).Pobox <> "" And entry.PostalAddresses(adid).Pobox IsNot Nothing Then
                                If entry.PostalAddresses(adid).Pobox.TrimEnd.TrimStart.Replace(vbCr, "") <> HomeAddressPostOfficeBox.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                    entry.PostalAddresses(adid).Pobox = HomeAddressPostOfficeBox
                                    nblsd = 1

                                End If
                            Else
                                entry.PostalAddresses(adid).Pobox = HomeAddressPostOfficeBox
                                nblsd = 1
                            End If
                        Else
                            If entry.PostalAddresses(adid).Pobox <> "" And entry.PostalAddresses(adid).Pobox IsNot Nothing Then
                                entry.PostalAddresses(adid).Pobox = ""
                                nblsd = 1
                            End If
                        End If
                        If HomeAddressState <> "" And HomeAddressState IsNot Nothing Then
                            If entry.PostalAddresses(adid).Region <> "" And entry.PostalAddresses(adid).Region IsNot Nothing Then
                                If entry.PostalAddresses(adid).Region.TrimEnd.TrimStart.Replace(vbCr, "") <> HomeAddressState.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                    entry.PostalAddresses(adid).Region = HomeAddressState
                                    nblsd = 1
                                End If
                            Else
                                entry.PostalAddresses(adid).Region = HomeAddressState
                                nblsd = 1
                            End If
                        Else
                            If entry.PostalAddresses(adid).Region <> "" And entry.PostalAddresses(adid).Region IsNot Nothing Then
                                entry.PostalAddresses(adid).Region = ""
                                nblsd = 1
                            End If
                        End If
                        If HomeAddressCountry <> "" And HomeAddressCountry IsNot Nothing Then
                            If entry.PostalAddresses(adid).Country <> "" And entry.PostalAddresses(adid).Country IsNot Nothing Then
                                If entry.PostalAddresses(adid).Country.TrimEnd.TrimStart.Replace(vbCr, "") <> HomeAddressCountry.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                    entry.PostalAddresses(adid).Country = HomeAddressCountry
                                    nblsd = 1

                                End If
                            Else
                                entry.PostalAddresses(adid).Country = HomeAddressCountry
                                nblsd = 1
                            End If
                        Else
                            If entry.PostalAddresses(adid).Country <> "" And entry.PostalAddresses(adid).Country IsNot Nothing Then
                                entry.PostalAddresses(adid).Country = ""
                                nblsd = 1
                            End If
                        End If
                        ' FormattedAddress is replaced only when nblsd is set. However, nblsd
                        ' covers every step so far, not just the home parts, so a change to the
                        ' notes, organization or web page alone also rewrites it here.
                        If nblsd = 1 Then
                            entry.PostalAddresses(adid).FormattedAddress = PostalAddress
                        End If
                    Else
                        ' The contact has addresses, but none of the home type. A new one is built
                        ' from the non-empty parts and added only when at least one part was set,
                        ' so an all-empty desktop address adds nothing.
                        Dim StrtPostalAddress As New Google.GData.Extensions.StructuredPostalAddress
                        Dim ctd As Integer = 0
                        If HomeAddressStreet <> "" And HomeAddressStreet IsNot Nothing Then
                            StrtPostalAddress.Street = HomeAddressStreet
                            ctd = 1

                        End If
                        If HomeAddressCity <> "" And HomeAddressCity IsNot Nothing Then
                            StrtPostalAddress.City = HomeAddressCity
                            ctd = 1

                        End If
                        If HomeAddressPostalCode <> "" And HomeAddressPostalCode IsNot Nothing Then
                            StrtPostalAddress.Postcode = HomeAddressPostalCode
                            ctd = 1

                        End If
                        If HomeAddressPostOfficeBox <> "" And HomeAddressPostOfficeBox IsNot Nothing Then
                            StrtPostalAddress.Pobox = HomeAddressPostOfficeBox
                            ctd = 1

                        End If
                        If HomeAddressState <> "" And HomeAddressState IsNot Nothing Then
                            StrtPostalAddress.Region = HomeAddressState
                            ctd = 1

                        End If
                        If HomeAddressCountry <> "" And HomeAddressCountry IsNot Nothing Then
                            StrtPostalAddress.Country = HomeAddressCountry
                            ctd = 1
                        End If

                        If ctd = 1 Then

                            StrtPostalAddress.Rel = "http://schemas.google.com/g/2005#home"
                            entry.PostalAddresses.Add(StrtPostalAddress)
                            nblsd = 1
                        End If

                    End If

                Else
                    ' The contact has no addresses at all. It gets the same build as a contact
                    ' that lacks only a home address.
                    Dim StrtPostalAddress As New Google.GData.Extensions.StructuredPostalAddress
                    Dim ctd As Integer = 0
                    If HomeAddressStreet <> "" And HomeAddressStreet IsNot Nothing Then
                        StrtPostalAddress.Street = HomeAddressStreet
                        ctd = 1

                    End If
                    If HomeAddressCity <> "" And HomeAddressCity IsNot Nothing Then
                        StrtPostalAddress.City = HomeAddressCity
                        ctd = 1

                    End If
                    If HomeAddressPostalCode <> "" And HomeAddressPostalCode IsNot Nothing Then
                        StrtPostalAddress.Postcode = HomeAddressPostalCode
                        ctd = 1

                    End If
                    If HomeAddressPostOfficeBox <> "" And HomeAddressPostOfficeBox IsNot Nothing Then
                        StrtPostalAddress.Pobox = HomeAddressPostOfficeBox
                        ctd = 1

                    End If
                    If HomeAddressState <> "" And HomeAddressState IsNot Nothing Then
                        StrtPostalAddress.Region = HomeAddressState
                        ctd = 1

                    End If
                    If HomeAddressCountry <> "" And HomeAddressCountry IsNot Nothing Then
                        StrtPostalAddress.Country = HomeAddressCountry
                        ctd = 1
                    End If

                    If ctd = 1 Then

                        StrtPostalAddress.Rel = "http://schemas.google.com/g/2005#home"
                        entry.PostalAddresses.Add(StrtPostalAddress)
                        nblsd = 1
                    End If
                End If
                'END HOME ADDRESS
                ' BUSINESS ADDRESS
                Dim adid1 As Integer
                ' The count is taken after the home step. A home address added just above makes it
                ' positive, so the work-type search runs over that address, finds no match, and
                ' falls to the build branch.
                If entry.PostalAddresses.Count > 0 Then
                    Dim bla1 As Boolean = False

                    For i As Integer = 0 To entry.PostalAddresses.Count - 1
                        If entry.PostalAddresses(i).Rel = "http://schemas.google.com/g/2005#work" Then
                            adid1 = i
                            bla1 = True
                            Exit For
                        End If
                    Next
                    If bla1 = True Then
                        ' Built the same way as the home text. It is written below whenever nblsd
                        ' is set, which by then includes any home change, so a home-only change
                        ' also rewrites the work formatted address.
                        Dim PostalAddress1 As String = ""

                        If BusinessAddressStreet <> "" Then
                            PostalAddress1 = BusinessAddressStreet + vbCrLf
                        End If
                        If BusinessAddressCity <> "" Then
                            PostalAddress1 = PostalAddress1 + BusinessAddressCity
                        End If
                        If BusinessAddressCity <> "" And BusinessAddressState <> "" Then
                            PostalAddress1 = PostalAddress1 + ","
                        End If
                        If BusinessAddressState <> "" Then
                            PostalAddress1 = PostalAddress1 + BusinessAddressState
                        End If
                        If BusinessAddressPostalCode <> "" Then
                            PostalAddress1 = PostalAddress1 + " " + BusinessAddressPostalCode
                        End If
                        PostalAddress1 = PostalAddress1 + vbCrLf
                        If BusinessAddressCountry <> "" Then
                            PostalAddress1 = PostalAddress1 + BusinessAddressCountry
                        End If
                        ' Same six-part pattern as the home address, applied to the first
                        ' work-type address at adid1.
                        If BusinessAddressStreet <> "" And BusinessAddressStreet IsNot Nothing Then
                            If entry.PostalAddresses(adid1).Street <> "" And entry.PostalAddresses(adid1).Street IsNot Nothing Then
                                If entry.PostalAddresses(adid1).Street.TrimEnd.TrimStart.Replace(vbCr, "") <> BusinessAddressStreet.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                    entry.PostalAddresses(adid1).Street = BusinessAddressStreet
                                    nblsd = 1

                                End If
                            Else
                                entry.PostalAddresses(adid1).Street = BusinessAddressStreet
                                nblsd = 1
                            End If
                        Else
                            If entry.PostalAddresses(adid1).Street <> "" And entry.PostalAddresses(adid1).Street IsNot Nothing Then
                                entry.PostalAddresses(adid1).Street = ""
                                nblsd = 1
                            End If
                        End If
                        If BusinessAddressCity <> "" And BusinessAddressCity IsNot Nothing Then
                            If entry.PostalAddresses(adid1).City <> "" And entry.PostalAddresses(adid1).City IsNot Nothing Then
                                If entry.PostalAddresses(adid1).City.TrimEnd.TrimStart.Replace(vbCr, "") <> BusinessAddressCity.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                    entry.PostalAddresses(adid1).City = BusinessAddressCity
                                    nblsd = 1
                                End If
                            Else
                                entry.PostalAddresses(adid1).City = BusinessAddressCity
                                nblsd = 1
                            End If
                        Else
                            If entry.PostalAddresses(adid1).City <> "" And entry.PostalAddresses(adid1).City IsNot Nothing Then
                                entry.PostalAddresses(adid1).City = ""
                                nblsd = 1
                            End If
                        End If
                        If BusinessAddressPostalCode <> "" And BusinessAddressPostalCode IsNot Nothing Then
                            If entry.PostalAddresses(adid1).Postcode <> "" And entry.PostalAddresses(adid1).Postcode IsNot Nothing Then
                                If entry.PostalAddresses(adid1).Postcode.TrimEnd.TrimStart.Replace(vbCr, "") <> BusinessAddressPostalCode.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                    entry.PostalAddresses(adid1).Postcode = BusinessAddressPostalCode
                                    nblsd = 1

                                End If
                            Else
                                entry.PostalAddresses(adid1).Postcode = BusinessAddressPostalCode
                                nblsd = 1
                            End If
                        Else
                            If entry.PostalAddresses(adid1).Postcode <> "" And entry.PostalAddresses(adid1).Postcode IsNot Nothing Then
                                entry.PostalAddresses(adid1).Postcode = ""
                                nblsd = 1
                            End If
                        End If
                        If BusinessAddressPostOfficeBox <> "" And BusinessAddressPostOfficeBox IsNot Nothing Then
                            If entry.PostalAddresses(adid1).Pobox <> "" And entry.PostalAddresses(adid1).Pobox IsNot Nothing Then
                                If entry.PostalAddresses(adid1).Pobox.TrimEnd.TrimStart.Replace(vbCr, "") <> BusinessAddressPostOfficeBox.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                    entry.PostalAddresses(adid1).Pobox = BusinessAddressPostOfficeBox
                                    nblsd = 1

                                End If
                            Else
                                entry.PostalAddresses(adid1).Pobox = BusinessAddressPostOfficeBox
                                nblsd = 1
                            End If
                        Else
                            If entry.PostalAddresses(adid1).Pobox <> "" And entry.PostalAddresses(adid1).Pobox IsNot Nothing Then
                                entry.PostalAddresses(adid1).Pobox = ""
                                nblsd = 1
                            End If
                        End If
                        If BusinessAddressState <> "" And BusinessAddressState IsNot Nothing Then
                            If entry.PostalAddresses(adid1).Region <> "" And entry.PostalAddresses(adid1).Region IsNot Nothing Then
                                If entry.PostalAddresses(adid1).Region.TrimEnd.TrimStart.Replace(vbCr, "") <> BusinessAddressState.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                    entry.PostalAddresses(adid1).Region = BusinessAddressState
                                    nblsd = 1

                                End If
                            Else
                                entry.PostalAddresses(adid1).Region = BusinessAddressState
                                nblsd = 1
                            End If
                        Else
                            If entry.PostalAddresses(adid1).Region <> "" And entry.PostalAddresses(adid1).Region IsNot Nothing Then
                                entry.PostalAddresses(adid1).Region = ""
                                nblsd = 1
                            End If
                        End If
                        If BusinessAddressCountry <> "" And BusinessAddressCountry IsNot Nothing Then
                            If entry.PostalAddresses(adid1).Country <> "" And entry.PostalAddresses(adid1).Country IsNot Nothing Then
                                If entry.PostalAddresses(adid1).Country.TrimEnd.TrimStart.Replace(vbCr, "") <> BusinessAddressCountry.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                    entry.PostalAddresses(adid1).Country = BusinessAddressCountry
                                    nblsd = 1

                                End If
                            Else
                                entry.PostalAddresses(adid1).Country = BusinessAddressCountry
                                nblsd = 1
                            End If
                        Else
                            If entry.PostalAddresses(adid1).Country <> "" And entry.PostalAddresses(adid1).Country IsNot Nothing Then
                                entry.PostalAddresses(adid1).Country = ""
                                nblsd = 1
                            End If
                        End If
                        If nblsd = 1 Then
                            entry.PostalAddresses(adid1).FormattedAddress = PostalAddress1
                        End If

                    Else
                        ' No work-type address exists, so a new one is added only when some
                        ' desktop business part is non-empty.
                        Dim StrtPostalAddress As New Google.GData.Extensions.StructuredPostalAddress
                        Dim ctd As Integer = 0
                        If Not BusinessAddressStreet Is Nothing And BusinessAddressStreet <> "" Then
                            StrtPostalAddress.Street = BusinessAddressStreet
                            ctd = 1

                        End If
                        If Not BusinessAddressCity Is Nothing And BusinessAddressCity <> "" Then
                            StrtPostalAddress.City = BusinessAddressCity
                            ctd = 1

                        End If
                        If Not BusinessAddressPostalCode Is Nothing And BusinessAddressPostalCode <> "" Then
                            StrtPostalAddress.Postcode = BusinessAddressPostalCode
                            ctd = 1

                        End If
                        If Not BusinessAddressPostOfficeBox Is Nothing And BusinessAddressPostOfficeBox <> "" Then
                            StrtPostalAddress.Pobox = BusinessAddressPostOfficeBox
                            ctd = 1

                        End If
                        If Not BusinessAddressState Is Nothing And BusinessAddressState <> "" Then
                            StrtPostalAddress.Region = BusinessAddressState
                            ctd = 1

                        End If
                        If Not BusinessAddressCountry Is Nothing And BusinessAddressCountry <> "" Then
                            StrtPostalAddress.Country = BusinessAddressCountry
                            ctd = 1
                        End If

                        If ctd = 1 Then

                            StrtPostalAddress.Rel = "http://schemas.google.com/g/2005#work"
                            entry.PostalAddresses.Add(StrtPostalAddress)
                            nblsd = 1
                        End If

                    End If
                Else
                    ' Reached when the contact still has no addresses after the home step, which
                    ' means no home address was added either.
                    Dim StrtPostalAddress As New Google.GData.Extensions.StructuredPostalAddress
                    Dim ctd As Integer = 0
                    If Not BusinessAddressStreet Is Nothing And BusinessAddressStreet <> "" Then
                        StrtPostalAddress.Street = BusinessAddressStreet
                        ctd = 1

                    End If
                    If Not BusinessAddressCity Is Nothing And BusinessAddressCity <> "" Then
                        StrtPostalAddress.City = BusinessAddressCity
                        ctd = 1

                    End If
                    If Not BusinessAddressPostalCode Is Nothing And BusinessAddressPostalCode <> "" Then
                        StrtPostalAddress.Postcode = BusinessAddressPostalCode
                        ctd = 1

                    End If
                    If Not BusinessAddressPostOfficeBox Is Nothing And BusinessAddressPostOfficeBox <> "" Then
                        StrtPostalAddress.Pobox = BusinessAddressPostOfficeBox
                        ctd = 1

                    End If
                    If Not BusinessAddressState Is Nothing And BusinessAddressState <> "" Then
                        StrtPostalAddress.Region = BusinessAddressState
                        ctd = 1

                    End If
                    If Not BusinessAddressCountry Is Nothing And BusinessAddressCountry <> "" Then
                        StrtPostalAddress.Country = BusinessAddressCountry
                        ctd = 1
                    End If

                    If ctd = 1 Then

                        StrtPostalAddress.Rel = "http://schemas.google.com/g/2005#work"
                        entry.PostalAddresses.Add(StrtPostalAddress)
                        nblsd = 1
                    End If
                End If
                'END BUSINESS ADDRESS
                'MOBILE NUMBER
                Dim iid1 As Integer
                If MobileNumber <> "" And MobileNumber IsNot Nothing Then
                    Dim blme As Boolean = False
                    For i As Integer = 0 To entry.Phonenumbers.Count - 1
                        If entry.Phonenumbers(i).Rel = "http://schemas.google.com/g/2005#mobile" Then
                            blme = True
                            iid1 = i
                            Exit For
                        End If
                    Next
                    If blme = True Then
                        ' The phone comparison is exact text equality. Example: "555 1234" against
                        ' "5551234" counts as a change, and the online value is overwritten.
                        If entry.Phonenumbers(iid1).Value <> MobileNumber Then
                            entry.Phonenumbers(iid1).Value = MobileNumber
                            nblsd = 1
                        End If
                    Else
                        Dim Phn As New Google.GData.Extensions.PhoneNumber
                        Phn.Value = MobileNumber
                        Phn.Rel = "http://schemas.google.com/g/2005#mobile"
                        entry.Phonenumbers.Add(Phn)
                        nblsd = 1
                    End If
                Else
                    ' An empty desktop mobile removes only that first mobile entry. Any later
                    ' mobile entries stay.
                    Dim blme As Boolean = False
                    For i As Integer = 0 To entry.Phonenumbers.Count - 1
                        If entry.Phonenumbers(i).Rel = "http://schemas.google.com/g/2005#mobile" Then
                            blme = True
                            iid1 = i
                            Exit For
                        End If
                    Next
                    If blme = True Then
                        entry.Phonenumbers.RemoveAt(iid1)
                        nblsd = 1
                    End If
                End If
                ' END MOBILE NUMBER
                ' An empty Home 1 takes Home 2's number, as Gmail has no empty first home number.
                If Home1Telephone = "" Then
                    Home1Telephone = Home2Telephone
                    Home2Telephone = ""
                End If
                ' 1 HOME PHONE
                Dim idp1 As Integer
                If Home1Telephone <> "" And Home1Telephone IsNot Nothing Then
                    Dim bh1 As Boolean = False
                    For i As Integer = 0 To entry.Phonenumbers.Count - 1
                        If entry.Phonenumbers(i).Rel = "http://schemas.google.com/g/2005#home" Then
                            bh1 = True
                            idp1 = i
                            Exit For
                        End If
                    Next
                    If bh1 = True Then
                        If entry.Phonenumbers(idp1).Value <> Home1Telephone Then
                            entry.Phonenumbers(idp1).Value = Home1Telephone
                            nblsd = 1

                        End If
                    Else
                        Dim hp As New Google.GData.Extensions.PhoneNumber
                        hp.Value = Home1Telephone
                        hp.Rel = "http://schemas.google.com/g/2005#home"
                        entry.Phonenumbers.Add(hp)
                        nblsd = 1
                    End If
                Else
                    Dim bh1 As Boolean = False
                    For i As Integer = 0 To entry.Phonenumbers.Count - 1
                        If entry.Phonenumbers(i).Rel = "http://schemas.google.com/g/2005#home" Then
                            bh1 = True
                            idp1 = i
                            Exit For
                        End If
                    Next
                    If bh1 = True Then
                        entry.Phonenumbers.RemoveAt(idp1)
                        nblsd = 1
                    End If
                End If
                'END HOME 1
                Dim idp11 As Integer
                ' Home 2 is the second phone with the home Rel, counted by ch1. Example: phones
                ' [home X, mobile M, home Y] give idp11 = 2, so Y is compared. When only one home
                ' phone exists, a new home phone is appended and becomes the second. The scan runs
                ' on the list as the Home 1 step left it, so an entry added or removed there
                ' shifts which one counts as second.
                If Home2Telephone <> "" And Home2Telephone IsNot Nothing Then
                    Dim bh1 As Boolean = False
                    Dim ch1 As Integer = 0
                    For i As Integer = 0 To entry.Phonenumbers.Count - 1
                        If entry.Phonenumbers(i).Rel = "http://schemas.google.com/g/2005#home" Then
                            ch1 = ch1 + 1
                            If ch1 = 2 Then
                                bh1 = True
                                idp11 = i


                                Exit For
                            End If

                        End If
                    Next
                    If bh1 = True Then
                        If entry.Phonenumbers(idp11).Value <> Home2Telephone Then
                            entry.Phonenumbers(idp11).Value = Home2Telephone
                            nblsd = 1

                        End If
                    Else
                        Dim hp As New Google.GData.Extensions.PhoneNumber
                        hp.Value = Home2Telephone
                        hp.Rel = "http://schemas.google.com/g/2005#home"
                        entry.Phonenumbers.Add(hp)
                        nblsd = 1
                    End If
                Else

                    ' An empty Home 2 removes the second home-type phone, if there is one, using
                    ' the same counting scan.
                    Dim bh1 As Boolean = False
                    Dim ch1 As Integer = 0
                    For i As Integer = 0 To entry.Phonenumbers.Count - 1
                        If entry.Phonenumbers(i).Rel = "http://schemas.google.com/g/2005#home" Then
                            ch1 = ch1 + 1
                            If ch1 = 2 Then
                                bh1 = True
                                idp11 = i


                                Exit For
                            End If

                        End If
                    Next
                    If bh1 = True Then
                        entry.Phonenumbers.RemoveAt(idp11)
                        nblsd = 1
                    End If

                End If
                'END HOME 2

                ' An empty Work 1 takes Work 2's number, as Gmail has no empty first work number.
                If Business1Telephone = "" Then
                    Business1Telephone = Business2Telephone
                    Business2Telephone = ""
                End If
                ' 1 Business PHONE
                Dim idp3 As Integer
                ' Business 1 is the first phone with the work Rel and is handled like Home 1.
                If Business1Telephone <> "" And Business1Telephone IsNot Nothing Then
                    Dim bh1 As Boolean = False
                    For i As Integer = 0 To entry.Phonenumbers.Count - 1
                        If entry.Phonenumbers(i).Rel = "http://schemas.google.com/g/2005#work" Then
                            bh1 = True
                            idp3 = i
                            Exit For
                        End If
                    Next
                    If bh1 = True Then
                        If entry.Phonenumbers(idp3).Value <> Business1Telephone Then
                            entry.Phonenumbers(idp3).Value = Business1Telephone
                            nblsd = 1

                        End If
                    Else
                        Dim hp As New Google.GData.Extensions.PhoneNumber
                        hp.Value = Business1Telephone
                        hp.Rel = "http://schemas.google.com/g/2005#work"
                        entry.Phonenumbers.Add(hp)
                        nblsd = 1
                    End If
                Else
                    Dim bh1 As Boolean = False
                    For i As Integer = 0 To entry.Phonenumbers.Count - 1
                        If entry.Phonenumbers(i).Rel = "http://schemas.google.com/g/2005#work" Then
                            bh1 = True
                            idp3 = i
                            Exit For
                        End If
                    Next
                    If bh1 = True Then
                        entry.Phonenumbers.RemoveAt(idp3)
                        nblsd = 1
                    End If
                End If
                'END business 1
                ' 1 Business 2 PHONE
                Dim idp311 As Integer
                ' Business 2 is the second work-type phone, counted the same way as Home 2. It is
                ' likewise affected by what the Business 1 step just added or removed.
                If Business2Telephone <> "" And Business2Telephone IsNot Nothing Then
                    Dim bh1 As Boolean = False
                    Dim ch1 As Integer = 0
                    For i As Integer = 0 To entry.Phonenumbers.Count - 1
                        If entry.Phonenumbers(i).Rel = "http://schemas.google.com/g/2005#work" Then
                            ch1 = ch1 + 1
                            If ch1 = 2 Then
                                bh1 = True
                                idp311 = i
                                Exit For
                            End If
                        End If
                    Next
                    If bh1 = True Then
                        If entry.Phonenumbers(idp311).Value <> Business2Telephone Then
                            entry.Phonenumbers(idp311).Value = Business2Telephone
                            nblsd = 1

                        End If
                    Else
                        Dim hp As New Google.GData.Extensions.PhoneNumber
                        hp.Value = Business2Telephone
                        hp.Rel = "http://schemas.google.com/g/2005#work"
                        entry.Phonenumbers.Add(hp)
                        nblsd = 1
                    End If
                Else
                    Dim bh1 As Boolean = False
                    Dim ch1 As Integer = 0
                    For i As Integer = 0 To entry.Phonenumbers.Count - 1
                        If entry.Phonenumbers(i).Rel = "http://schemas.google.com/g/2005#work" Then
                            ch1 = ch1 + 1
                            If ch1 = 2 Then
                                bh1 = True
                                idp311 = i
                                Exit For
                            End If
                        End If
                    Next
                    If bh1 = True Then
                        entry.Phonenumbers.RemoveAt(idp311)
                        nblsd = 1
                    End If

                End If
                'END business2

                ' Business Fax PHONE
                Dim idp312 As Integer
                ' Each fax type keeps a single entry: the first phone with that Rel is updated,
                ' added or removed.
                If BusinessFax <> "" And BusinessFax IsNot Nothing Then
                    Dim bh1 As Boolean = False
                    For i As Integer = 0 To entry.Phonenumbers.Count - 1
                        If entry.Phonenumbers(i).Rel = "http://schemas.google.com/g/2005#work_fax" Then
                            bh1 = True
                            idp312 = i
                            Exit For
                        End If
                    Next
                    If bh1 = True Then
                        If entry.Phonenumbers(idp312).Value <> BusinessFax Then
                            entry.Phonenumbers(idp312).Value = BusinessFax
                            nblsd = 1

                        End If
                    Else
                        Dim hp As New Google.GData.Extensions.PhoneNumber
                        hp.Value = BusinessFax
                        hp.Rel = "http://schemas.google.com/g/2005#work_fax"
                        entry.Phonenumbers.Add(hp)
                        nblsd = 1
                    End If
                Else
                    Dim bh1 As Boolean = False
                    For i As Integer = 0 To entry.Phonenumbers.Count - 1
                        If entry.Phonenumbers(i).Rel = "http://schemas.google.com/g/2005#work_fax" Then
                            bh1 = True
                            idp312 = i
                            Exit For
                        End If
                    Next
                    If bh1 = True Then
                        entry.Phonenumbers.RemoveAt(idp312)
                        nblsd = 1

                    End If
                End If
                'END business Fax
                'Home FAX
                Dim idp313 As Integer
                ' The home fax follows the work fax pattern, using the home_fax Rel.
                If HomeFax <> "" And HomeFax IsNot Nothing Then
                    Dim bh1 As Boolean = False
                    For i As Integer = 0 To entry.Phonenumbers.Count - 1
                        If entry.Phonenumbers(i).Rel = "http://schemas.google.com/g/2005#home_fax" Then
                            bh1 = True
                            idp313 = i
                            Exit For
                        End If
                    Next
                    If bh1 = True Then
                        If entry.Phonenumbers(idp313).Value <> HomeFax Then
                            entry.Phonenumbers(idp313).Value = HomeFax
                            nblsd = 1

                        End If
                    Else
                        Dim hp As New Google.GData.Extensions.PhoneNumber
                        hp.Value = HomeFax
                        hp.Rel = "http://schemas.google.com/g/2005#home_fax"
                        entry.Phonenumbers.Add(hp)
                        nblsd = 1
                    End If
                Else
                    Dim bh1 As Boolean = False
                    For i As Integer = 0 To entry.Phonenumbers.Count - 1
                        If entry.Phonenumbers(i).Rel = "http://schemas.google.com/g/2005#home_fax" Then
                            bh1 = True
                            idp313 = i
                            Exit For
                        End If
                    Next
                    If bh1 = True Then
                        entry.Phonenumbers.RemoveAt(idp313)
                        nblsd = 1

                    End If
                End If
                'END Home Fax
                Dim orgnotfnd As Boolean = False
                ' Group membership is synced only when CheckBox2 is checked. Memberships already
                ' on the contact can be added to here but are never removed.
                If CheckBox2.Checked = True Then
                    If Grpc <> "" And Grpc IsNot Nothing Then
                        Dim cefhj As String()
                        ReDim cefhj(1000)
                        ' Grpc is split on commas. Each piece is compared to the titles with
                        ' surrounding spaces trimmed on both sides, but InsGroup and FindRef
                        ' receive the untrimmed piece. Example: "Friends, Work" yields "Friends"
                        ' and " Work", and " Work" matches a title "Work".
                        cefhj = Grpc.Split(",")
                        For brfs As Integer = 0 To cefhj.Length - 1
                            orgnotfnd = False
                            ' Only the first groupCount entries of groupTitles are searched, so
                            ' groupCount must not exceed the array's length.
                            For fmbr As Integer = 0 To groupCount - 1
                                If cefhj(brfs).TrimEnd.TrimStart = groupTitles(fmbr).TrimEnd.TrimStart Then

                                    orgnotfnd = True
                                    Exit For
                                End If
                            Next
                            ' A name not found among the first groupCount entries of groupTitles is
                            ' created with InsGroup, and GetGroups runs, before FindRef is asked for
                            ' its reference below.
                            If orgnotfnd = False Then
                                InsGroup(cefhj(brfs))


                                GetGroups()
                            End If
                            Dim grpmp As Google.GData.Contacts.GroupMembership
                            Dim bfTr As Boolean = False
                            For fmbr As Integer = 0 To entry.GroupMembership.Count - 1
                                ' An existing membership is recognised by comparing its HRef with
                                ' the FindRef reference after "/full" is replaced by "/base" and
                                ' "https" by "http". FindRef is called again for every membership
                                ' checked, and once more when a membership is added.
                                If entry.GroupMembership(fmbr).HRef = FindRef(cefhj(brfs)).Replace("/full", "/base").Replace("https", "http") Then
                                    bfTr = True
                                    Exit For
                                End If
                            Next
                            If bfTr = False Then
                                grpmp = New GroupMembership
                                ' The appended membership uses the FindRef reference with only
                                ' "/full" replaced by "/base".
                                grpmp.HRef = FindRef(cefhj(brfs)).Replace("/full", "/base")
                                entry.GroupMembership.Add(grpmp)
                                nblsd = 1

                            End If
                        Next
                    End If
                End If

                ' Update is sent only when some step changed the contact. A WebException from the
                ' first call leads to exactly one more call. An exception from that second call
                ' escapes this inner Try and is caught by the outer handler, because WebException
                ' derives from SystemException.
                If nblsd = 1 Then
                    Try
                        cid = cr.Update(entry)

                    Catch ex2b4 As System.Net.WebException

                        cid = cr.Update(entry)

                    End Try
                End If
                ' The counters rise for every matched contact that reaches this point, whether or
                ' not an Update was needed. They are skipped when any exception jumps to the
                ' handler below.
                cnt_run = cnt_run + 1
                CNT_OK = CNT_OK + 1
            End If
        Catch wbe As SystemException

            ' The error is logged with its message and the company and is not rethrown. The second
            ' Try then does nothing, because blfound is still True.
            If comp <> "" And comp IsNot Nothing Then
                WriteErrorLog(wbe.Message + " at the Contact " + comp)
            End If
        End Try

        ' Second Try: the create path. It runs after the first one in every call that gets this
        ' far, but it acts only when the search found no match.
        Try
            If blfound = False Then
                ' The new contact is built from non-empty values only, so there is nothing to
                ' clear. Here nblsd records whether anything at all was set.
                Dim nConE As Google.Contacts.Contact = New Google.Contacts.Contact()

                Dim nblsd As Integer = 0

                If notes IsNot Nothing And notes <> "" Then
                    nConE.Content = notes
                    nblsd = 1
                End If


                ' The organization gets the title and the company, with Label set to the company.
                ' It is added only when at least one of the two was set.
                Dim iorg As New Google.GData.Extensions.Organization
                Dim cmrd As Integer = 0

                If jobti IsNot Nothing And jobti <> "" Then
                    iorg.Title = jobti
                    cmrd = 1

                End If


                If comp IsNot Nothing And comp <> "" Then
                    iorg.Name = comp
                    iorg.Label = comp

                    cmrd = 1
                End If

                If cmrd = 1 Then
                    If comp = "" Or comp = Nothing Then
                        If jobti <> "" And jobti IsNot Nothing Then

                            iorg.Label = jobti
                        End If
                    End If
                    nConE.Organizations.Add(iorg)
                    nblsd = 1
                End If


                ' The web page becomes a single home-page site on the new contact.
                If webpage <> "" And webpage IsNot Nothing Then
                    Dim webs As New Google.GData.Contacts.Website
                    webs.Href = webpage
                    webs.Rel = "home-page"
                    nConE.ContactEntry.Websites.Add(webs)
                    nblsd = 1
                End If

                ' The home address parts are collected into one structured address with the home
                ' Rel. It is added only when some part is non-empty, and no formatted address is
                ' set on this path.
                Dim StrtPostalAddress As New Google.GData.Extensions.StructuredPostalAddress
                Dim ctd As Integer = 0

                If HomeAddressStreet <> "" And HomeAddressStreet IsNot Nothing Then
                    StrtPostalAddress.Street = HomeAddressStreet


                    ctd = 1

                End If
                If HomeAddressCity <> "" And HomeAddressCity IsNot Nothing Then
                    StrtPostalAddress.City = HomeAddressCity
                    ctd = 1


                End If
                If HomeAddressPostalCode <> "" And HomeAddressPostalCode IsNot Nothing Then
                    StrtPostalAddress.Postcode = HomeAddressPostalCode
                    ctd = 1

                End If
                If HomeAddressPostOfficeBox <> "" And HomeAddressPostOfficeBox IsNot Nothing Then
                    StrtPostalAddress.Pobox = HomeAddressPostOfficeBox
                    ctd = 1

                End If
                If HomeAddressState <> "" And HomeAddressState IsNot Nothing Then
                    StrtPostalAddress.Region = HomeAddressState
                    ctd = 1

                End If
                If HomeAddressCountry <> "" And HomeAddressCountry IsNot Nothing Then
                    StrtPostalAddress.Country = HomeAddressCountry
                    ctd = 1
                End If

                If ctd = 1 Then

                    StrtPostalAddress.Rel = "http://schemas.google.com/g/2005#home"
                    nConE.PostalAddresses.Add(StrtPostalAddress)
                    nblsd = 1
                End If



                'End Home Address
                'Business Address
                Dim StrtPostalAddress2 As New Google.GData.Extensions.StructuredPostalAddress
                Dim bctd As Integer = 0

                If BusinessAddressStreet <> "" And BusinessAddressStreet IsNot Nothing Then
                    StrtPostalAddress2.Street = BusinessAddressStreet


                    bctd = 1

                End If
                If BusinessAddressCity <> "" And BusinessAddressCity IsNot Nothing Then
                    StrtPostalAddress2.City = BusinessAddressCity
                    bctd = 1


                End If
                If BusinessAddressPostalCode <> "" And BusinessAddressPostalCode IsNot Nothing Then
                    StrtPostalAddress2.Postcode = BusinessAddressPostalCode
                    bctd = 1

                End If
                If BusinessAddressPostOfficeBox <> "" And BusinessAddressPostOfficeBox IsNot Nothing Then
                    StrtPostalAddress2.Pobox = BusinessAddressPostOfficeBox
                    bctd = 1

                End If
                If BusinessAddressState <> "" And BusinessAddressState IsNot Nothing Then
                    StrtPostalAddress2.Region = BusinessAddressState
                    bctd = 1

                End If
                If BusinessAddressCountry <> "" And BusinessAddressCountry IsNot Nothing Then
                    StrtPostalAddress2.Country = BusinessAddressCountry
                    bctd = 1
                End If


                If bctd = 1 Then

                    StrtPostalAddress2.Rel = "http://schemas.google.com/g/2005#work"
                    nConE.PostalAddresses.Add(StrtPostalAddress2)
                    nblsd = 1
                End If

                'End Business Address
                'Start Mobile number
                If MobileNumber <> "" And MobileNumber IsNot Nothing Then
                    Dim Phn As New Google.GData.Extensions.PhoneNumber
                    Phn.Value = MobileNumber
                    Phn.Rel = "http://schemas.google.com/g/2005#mobile"
                    nConE.Phonenumbers.Add(Phn)
                    nblsd = 1
                End If
                'End mobile number
                'start 1 Home
                If Home1Telephone <> "" And Home1Telephone IsNot Nothing Then
                    Dim hp As New Google.GData.Extensions.PhoneNumber
                    hp.Value = Home1Telephone
                    hp.Rel = "http://schemas.google.com/g/2005#home"
                    nConE.Phonenumbers.Add(hp)
                    nblsd = 1
                End If


                'end 1 Home
                'start 2 Home
                If Home2Telephone <> "" And Home2Telephone IsNot Nothing Then
                    Dim hp As New Google.GData.Extensions.PhoneNumber
                    hp.Value = Home2Telephone
                    hp.Rel = "http://schemas.google.com/g/2005#home"
                    nConE.Phonenumbers.Add(hp)
                    nblsd = 1
                End If


                'end 2 Home
                'start 1 Business
                If Business1Telephone <> "" And Business1Telephone IsNot Nothing Then
                    Dim hp As New Google.GData.Extensions.PhoneNumber
                    hp.Value = Business1Telephone
                    hp.Rel = "http://schemas.google.com/g/2005#work"
                    nConE.Phonenumbers.Add(hp)
                    nblsd = 1
                End If


                'end 1 Business
                'start 2 Business
                If Business2Telephone <> "" And Business2Telephone IsNot Nothing Then
                    Dim hp As New Google.GData.Extensions.PhoneNumber
                    hp.Value = Business2Telephone
                    hp.Rel = "http://schemas.google.com/g/2005#work"
                    nConE.Phonenumbers.Add(hp)
                    nblsd = 1
                End If


                'end 2 Business
                'start Business Fax
                If BusinessFax <> "" And BusinessFax IsNot Nothing Then
                    Dim hp As New Google.GData.Extensions.PhoneNumber
                    hp.Value = BusinessFax
                    hp.Rel = "http://schemas.google.com/g/2005#work_fax"
                    nConE.Phonenumbers.Add(hp)
                    nblsd = 1
                End If


                'end Business Fax
                'start Home Fax
                If HomeFax <> "" And HomeFax IsNot Nothing Then
                    Dim hp As New Google.GData.Extensions.PhoneNumber
                    hp.Value = HomeFax
                    hp.Rel = "http://schemas.google.com/g/2005#home_fax"
                    nConE.Phonenumbers.Add(hp)
                    nblsd = 1
                End If


                'end Home Fax

                Dim orgnotfnd As Boolean = False
                ' On a new contact, every piece of Grpc gets a membership without any duplicate
                ' check, so a name listed twice yields two identical memberships. Unknown names
                ' are created and the titles reloaded first, as in the update path.
                If CheckBox2.Checked = True Then
                    If Grpc <> "" And Grpc IsNot Nothing Then
                        Dim cefhj As String()
                        ReDim cefhj(1000)
                        cefhj = Grpc.Split(",")
                        For brfs As Integer = 0 To cefhj.Length - 1
                            orgnotfnd = False
                            For fmbr As Integer = 0 To groupCount - 1
                                If cefhj(brfs).TrimEnd.TrimStart = groupTitles(fmbr).TrimEnd.TrimStart Then

                                    orgnotfnd = True
                                    Exit For
                                End If
                            Next
                            If orgnotfnd = False Then
                                InsGroup(cefhj(brfs))


                                GetGroups()
                            End If
                            Dim grpmp As New Google.GData.Contacts.GroupMembership
                            ' The reference is used with "/full" replaced by "/base", the same
                            ' form the update path appends.
                            grpmp.HRef = FindRef(cefhj(brfs)).Replace("/full", "/base")
                            nConE.GroupMembership.Add(grpmp)
                            nblsd = 1

                        Next
                    End If
                End If



                ' New contacts are not sent here. They are marked as batch inserts, added to
                ' newGmailContacts, and not counted in cnt_run or CNT_OK at this point. A contact
                ' with nothing to set is counted as done without any request.
                If nblsd = 1 Then

                    nConE.BatchData = New GDataBatchEntryData("insert", GDataBatchOperationType.insert)

                    newGmailContacts.Add(nConE)

                Else
                    cnt_run = cnt_run + 1
                    CNT_OK = CNT_OK + 1


                End If
            End If
        Catch wbe2 As SystemException
            ' A failure before the contact reaches newGmailContacts leaves it neither queued nor
            ' counted. The message is logged with the company.
            If comp <> "" And comp IsNot Nothing Then
                WriteErrorLog(wbe2.Message + " at the Contact at cpName" + comp)
            End If
        End Try


    End Sub

End Class
