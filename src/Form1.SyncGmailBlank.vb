' Copies one Outlook contact's fields into a Google Contacts address book that the form already
' holds in memory. SyncGmailBlank first cleans every argument. It then looks the contact up by
' email across the parallel gmailFirstEmails, gmailFullNames and gmailContacts arrays. After that
' it either edits the matched Contact field by field or builds a new Contact from scratch. In the
' update path a single change flag decides whether cr.Update is called, and in the insert path the
' finished contact goes onto newGmailContacts. Group names are resolved through groupTitles,
' groupCount, InsGroup, GetGroups and FindRef, and the form-level counters cnt_run and CNT_OK are
' shared with the caller.
Imports Google.GData
Imports Google.GData.Contacts
Imports Google.GData.Extensions
Imports Google.Contacts
Imports Google.GData.Client
Imports Outlook = Microsoft.Office.Interop.Outlook


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Brings one local contact into line with the online address book. The local side wins: a
    ''' local value overwrites the online one, and an empty local field clears the online field,
    ''' except groups, which are only ever added. A contact with a match is updated in place and
    ''' sent with cr.Update only if something changed. A contact with no match is built from its
    ''' non-empty fields and queued in newGmailContacts for a batch insert. A SystemException inside
    ''' either branch is caught and logged, so one bad contact does not stop the caller's loop.
    ''' </summary>
    Public Sub SyncGmailBlank(ByVal Email1 As String, ByVal Email2 As String, ByVal Email3 As String, ByVal HomeAddress As String, ByVal HomeAddressStreet As String, ByVal HomeAddressCity As String, ByVal HomeAddressPostalCode As String, ByVal HomeAddressPostOfficeBox As String, ByVal HomeAddressState As String, ByVal HomeAddressCountry As String, ByVal BusinessAddress As String, ByVal BusinessAddressStreet As String, ByVal BusinessAddressCity As String, ByVal BusinessAddressPostalCode As String, ByVal BusinessAddressPostOfficeBox As String, ByVal BusinessAddressState As String, ByVal BusinessAddressCountry As String, ByVal MobileNumber As String, ByVal Home1Telephone As String, ByVal Home2Telephone As String, ByVal Business1Telephone As String, ByVal Business2Telephone As String, ByVal HomeFax As String, ByVal BusinessFax As String, ByVal webpage As String, ByVal jobti As String, ByVal comp As String, ByVal notes As String, ByVal Grpc As String, ByVal Pht As String)
        ' TrimSp is applied to every argument before any comparison, so the array searches, the
        ' field comparisons and the values written online all see the cleaned strings. Every
        ' parameter is ByVal, so reassigning them here never changes the caller's variables.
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

        ' The phone numbers, company and job title get a second trim of leading and trailing white
        ' space after TrimSp, so " 555 1234 " reaches the phone comparisons as "555 1234". Each
        ' line tests for Nothing first because calling TrimStart on Nothing would throw.
        If Home1Telephone IsNot Nothing Then Home1Telephone = Home1Telephone.TrimStart().TrimEnd()
        If Home2Telephone IsNot Nothing Then Home2Telephone = Home2Telephone.TrimStart().TrimEnd()
        If Business1Telephone IsNot Nothing Then Business1Telephone = Business1Telephone.TrimStart().TrimEnd()
        If Business2Telephone IsNot Nothing Then Business2Telephone = Business2Telephone.TrimStart().TrimEnd()
        If MobileNumber IsNot Nothing Then MobileNumber = MobileNumber.TrimStart().TrimEnd()
        If comp IsNot Nothing And comp <> "" Then comp = comp.TrimEnd.TrimStart()
        If jobti IsNot Nothing And jobti <> "" Then jobti = jobti.TrimEnd.TrimStart()
        ' When CheckBox2 is ticked and ComboBox4 has text, every branch below ends with Grpc set
        ' to ComboBox4.Text, so the comma-separated list passed in is replaced by that one name.
        ' Both group sections further down also require CheckBox2 to be ticked, so with it
        ' unticked no group work happens at all.
        If CheckBox2.Checked And ComboBox4.Text IsNot Nothing And ComboBox4.Text <> "" Then 'Primary Group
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

        ' gmailFirstEmails, gmailFullNames and gmailContacts are read at the same index, so the
        ' three arrays must stay the same length and in the same order.
        Dim ourContact As Contact
        ' ContactFound and ourContact are set only by the scan below. The update branch runs only
        ' when ContactFound is True, so it never reads an ourContact that the scan did not assign.
        Dim ContactFound As Boolean = False
        Dim InxArr As Integer
        Dim pStart As Integer = 0
        ' Each pass scans for Email1, then Email2, then Email3, starting at pStart. A hit whose
        ' gmailFullNames slot is non-empty is skipped: pStart moves past it and the pass restarts
        ' from Email1. pStart is shared, so after a skip all three scans resume from that position.
        ' A later hit overwrites ourContact, so a match on Email3 wins over one on Email1. The loop
        ' ends with Exit Do once a pass completes without a skip.
        Do

            'First Email Scan
            If Email1 <> "" And Email1 IsNot Nothing Then
                ' Array.IndexOf returns -1 when the address is not in gmailFirstEmails at or after
                ' pStart, which leaves ContactFound unchanged.
                InxArr = Array.IndexOf(gmailFirstEmails, Email1, pStart)
                If InxArr > 0 Then
                    ' An index counts as a match only while its gmailFullNames entry is empty.
                    ' Otherwise the search continues past it.
                    If gmailFullNames(InxArr) = "" Then
                        ContactFound = True
                        ourContact = gmailContacts(InxArr)
                    Else
                        pStart = InxArr + 1
                        Continue Do
                    End If
                End If
            End If

            'Second Email Scan
            If Email2 <> "" And Email2 IsNot Nothing Then
                InxArr = Array.IndexOf(gmailFirstEmails, Email2, pStart)
                If InxArr > 0 Then
                    If gmailFullNames(InxArr) = "" Then
                        ContactFound = True
                        ourContact = gmailContacts(InxArr)
                    Else
                        pStart = InxArr + 1
                        Continue Do
                    End If
                End If
            End If

            'Third Email Scan
            If Email3 <> "" And Email3 IsNot Nothing Then
                InxArr = Array.IndexOf(gmailFirstEmails, Email3, pStart)
                If InxArr > 0 Then
                    If gmailFullNames(InxArr) = "" Then
                        ContactFound = True
                        ourContact = gmailContacts(InxArr)
                    Else
                        pStart = InxArr + 1
                        Continue Do
                    End If
                End If
            End If

            ' Reaching Exit Do means a full pass ran without hitting a slot that has a full name.
            ' Example: Email1 is found at index 5 but that slot has a name, so pStart becomes 6
            ' and the pass restarts. On the next pass Email1 is not found from 6 on, so IndexOf
            ' returns -1. Email2 is found at 9 with an empty name, so ourContact becomes
            ' gmailContacts(9) and the loop stops here. Each restart raises pStart, so the loop
            ' always ends.
            Exit Do

        Loop

        ' And binds tighter than Or, so this reads as "all three are empty strings" or "all three
        ' are Nothing". VB compares Nothing as equal to "", so a mix such as Email1 Nothing with
        ' the others "" also meets the first test. The search above does nothing when every
        ' address is empty. This exit comes before both branches, so each branch can rely on at
        ' least one non-empty address.
        If Email1 = "" And Email2 = "" And Email3 = "" Or Email1 Is Nothing And Email2 Is Nothing And Email3 Is Nothing Then WriteErrorLog("Contact Failed due to no name and email in Outlook.") : Exit Sub

        If ContactFound = True Then 'If the Contact in Gmail, The check for Blank
            Try

                'Notes
                Dim nts As Integer = 0
                If notes IsNot Nothing And notes <> "" Then
                    If ourContact.Content IsNot Nothing And ourContact.Content <> "" Then
                        ' Both sides are trimmed and stripped of carriage returns before
                        ' comparing. So "line one" CR LF "line two" online and "line one" LF "line
                        ' two" locally count as equal and leave nts alone. Any other difference
                        ' replaces the online text with the local notes exactly as passed.
                        If ourContact.Content.TrimEnd().TrimStart().Replace(vbCr, "") <> notes.TrimEnd().TrimStart().Replace(vbCr, "") Then
                            ourContact.Content = notes
                            nts = 1
                        End If
                    Else
                        ourContact.Content = notes
                        nts = 1
                    End If
                Else
                    ' Empty local notes clear the online content. A Content of Nothing compares
                    ' equal to "", so a contact that already has no notes online is left unchanged
                    ' and does not set nts.
                    If ourContact.Content <> "" Then
                        ourContact.Content = ""
                        nts = 1
                    End If
                End If

                'Job Title and Company
                Dim jbtc As Integer = 0
                ' organizing is filled and attached only when the online contact has no
                ' organization entry at all. When one exists, only Organizations(0) is compared
                ' and edited, and any further entries are left as they are.
                Dim organizing As New Google.GData.Extensions.Organization
                If ourContact.ContactEntry.Organizations.Count > 0 Then 'Check if contact has organization data in Gmail
                    If jobti IsNot Nothing And jobti <> "" Then 'Job title found in Outlook
                        If ourContact.Organizations(0).Title IsNot Nothing And ourContact.Organizations(0).Title <> "" Then 'Job Title at Gmail found
                            ' The title comparison uses the same trim and carriage-return rule as
                            ' the notes. A title that differs only by surrounding spaces or CR
                            ' characters is therefore not rewritten.
                            If ourContact.Organizations(0).Title.TrimEnd.TrimStart.Replace(vbCr, "") <> jobti.TrimEnd.TrimStart.Replace(vbCr, "") Then 'Difference in Job Title at Gmail and Outlook
                                ourContact.Organizations(0).Title = jobti
                                jbtc = 1
                            End If
                        Else
                            ourContact.Organizations(0).Title = jobti
                            jbtc = 1
                        End If
                    Else
                        ' No local title but one online: the online title is cleared and jbtc
                        ' records the change, so the label step below can still react to it.
                        If ourContact.Organizations(0).Title <> "" And ourContact.Organizations(0).Title IsNot Nothing Then 'No Job Title in Outlook but not Gmail
                            ourContact.Organizations(0).Title = ""
                            jbtc = 1
                        End If
                    End If

                    If comp IsNot Nothing And comp <> "" Then
                        If ourContact.Organizations(0).Name IsNot Nothing And ourContact.Organizations(0).Name <> "" Then 'Company Exists and no empty field at Gmail 
                            If ourContact.Organizations(0).Name.TrimEnd.TrimStart.Replace(vbCr, "") <> comp.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                ourContact.Organizations(0).Name = comp
                                ' Label is rewritten only when the organization has no Rel. An
                                ' entry classified by Rel keeps its Rel and gets no label, while a
                                ' labelled entry has its label follow the new company name.
                                If ourContact.Organizations(0).Rel Is Nothing Then
                                    ourContact.Organizations(0).Label = comp
                                End If
                                jbtc = 1
                            End If
                        Else
                            ourContact.Organizations(0).Name = comp
                            jbtc = 1
                        End If
                    Else
                        ' Clearing the company does not clear the label here. The label is
                        ' rewritten only by the jbtc step below, and only when a job title
                        ' remains; with both title and company empty, the old label stays.
                        If ourContact.Organizations(0).Name <> "" And ourContact.Organizations(0).Name IsNot Nothing Then 'Comp empty in Outlook but not Gmail
                            ourContact.Organizations(0).Name = ""
                            jbtc = 1
                        End If
                    End If

                    If jbtc = 1 Then
                        ' After any title or company change, an empty company combined with a
                        ' non-empty title makes the title the label of a Rel-less entry. For
                        ' example, comp "" and jobti "Engineer" give Label "Engineer". jbtc itself
                        ' only feeds nts, which is what makes these edits count toward the update.
                        If (comp = "" Or comp = Nothing) And jobti <> "" And jobti IsNot Nothing Then
                            If ourContact.Organizations(0).Rel Is Nothing Then
                                ourContact.Organizations(0).Label = jobti
                            End If
                        End If
                        nts = 1
                    End If

                Else
                    ' organizing starts with Nothing fields, so these comparisons succeed for any
                    ' non-empty value. The company is always copied into Label as well, because
                    ' this new entry has no Rel.
                    If jobti IsNot Nothing And jobti <> "" Then
                        If organizing.Title <> jobti Then
                            organizing.Title = jobti
                            jbtc = 1
                        End If
                    End If
                    If comp IsNot Nothing And comp <> "" Then
                        If organizing.Name <> comp Then
                            organizing.Name = comp
                            organizing.Label = comp
                            jbtc = 1
                        End If
                    End If
                    If jbtc = 1 Then
                        ' The new organization is attached only if a title or a company was set,
                        ' so an empty title and company add nothing. With a title but no company,
                        ' the label falls back to the title.
                        If (comp = "" Or comp = Nothing) And jobti <> "" And jobti IsNot Nothing Then
                            organizing.Label = jobti
                        End If
                        ourContact.Organizations.Add(organizing)
                        nts = 1
                    End If
                End If

                'Email
                If Email1 <> "" And Email1 IsNot Nothing Then
                    ' A local address is added only if no online email has exactly that Address.
                    ' Email1 is filed under the home rel, while Email2 and Email3 both use the
                    ' work rel. Existing online entries keep whatever rel they already had.
                    Dim eml As Boolean = False
                    For i As Integer = 0 To ourContact.Emails.Count - 1
                        If ourContact.Emails(i).Address = Email1 Then
                            eml = True
                            Exit For
                        End If
                    Next
                    If eml = False Then
                        Dim eadd As New EMail(Email1)
                        eadd.Rel = "http://schemas.google.com/g/2005#home"
                        ourContact.Emails.Add(eadd)
                        nts = 1
                    End If
                End If

                If Email2 <> "" And Email2 IsNot Nothing Then
                    Dim eml1 As Boolean = False
                    For i As Integer = 0 To ourContact.Emails.Count - 1
                        If ourContact.Emails(i).Address = Email2 Then
                            eml1 = True
                            Exit For
                        End If
                    Next
                    If eml1 = False Then
                        Dim eadd1 As New EMail(Email2)
                        eadd1.Rel = "http://schemas.google.com/g/2005#work"
                        ourContact.Emails.Add(eadd1)
                        nts = 1
                    End If
                End If

                If Email3 <> "" And Email3 IsNot Nothing Then
                    Dim eml2 As Boolean = False
                    For i As Integer = 0 To ourContact.Emails.Count - 1
                        If ourContact.Emails(i).Address = Email3 Then
                            eml2 = True
                            Exit For
                        End If
                    Next
                    If eml2 = False Then
                        Dim eadd2 As New EMail(Email3)
                        eadd2.Rel = "http://schemas.google.com/g/2005#work"
                        ourContact.Emails.Add(eadd2)
                        nts = 1
                    End If
                End If

                If Email1 = "" And Email2 = "" And Email3 = "" Then
                    If ourContact.Emails.Count > 0 Then
                        ourContact.Emails.Clear()
                        nts = 1
                    End If
                End If

                ' Walking from the last index down lets RemoveAt run without shifting entries that
                ' are still to be checked. Any online address equal to none of the three local
                ' ones is removed. For example, online a, b, c with local Email1 a and Email2 c
                ' drops b and keeps a and c. The adds above run first, so afterwards every
                ' remaining address is one of the local ones.
                If ourContact.Emails.Count > 0 Then 'Rectify Emails not found in Outlook
                    For q As Integer = ourContact.Emails.Count - 1 To 0 Step -1
                        If ourContact.Emails(q).Address <> Email1 And ourContact.Emails(q).Address <> Email2 And ourContact.Emails(q).Address <> Email3 Then
                            ourContact.Emails.RemoveAt(q)
                            nts = 1
                        End If
                    Next
                End If


                'Web Page
                If webpage <> "" And webpage IsNot Nothing Then

                    ' Every "home-page" entry is visited from the end. An entry whose HRef differs
                    ' from webpage is removed, and one that matches is kept. So two home-page
                    ' entries of which one matches leave only the matching one, and nothing new is
                    ' added. A fresh entry is appended only when none matched. Websites with any
                    ' other Rel are never touched.
                    If ourContact.ContactEntry.Websites.Count > 0 Then
                        Dim wxists As Boolean = False
                        For w1 As Integer = ourContact.ContactEntry.Websites.Count - 1 To 0 Step -1
                            If ourContact.ContactEntry.Websites(w1).Rel = "home-page" Then
                                If ourContact.ContactEntry.Websites(w1).HRef <> webpage Then
                                    ourContact.ContactEntry.Websites.RemoveAt(w1)
                                    nts = 1
                                Else
                                    wxists = True
                                End If
                            End If
                        Next
                        If wxists = False Then
                            Dim webp As New Website
                            webp.HRef = webpage
                            webp.Rel = "home-page"
                            ourContact.ContactEntry.Websites.Add(webp)
                            nts = 1
                        End If
                    Else
                        Dim webp As New Website
                        webp.HRef = webpage
                        webp.Rel = "home-page"
                        ourContact.ContactEntry.Websites.Add(webp)
                        nts = 1
                    End If

                Else
                    ' An empty local web page removes every "home-page" entry. The loop again runs
                    ' backward so that a removal does not make it skip the next entry.
                    If ourContact.ContactEntry.Websites.Count > 0 Then
                        For w1 As Integer = ourContact.ContactEntry.Websites.Count - 1 To 0 Step -1
                            If ourContact.ContactEntry.Websites(w1).Rel = "home-page" Then
                                ourContact.ContactEntry.Websites.RemoveAt(w1)
                                nts = 1
                            End If
                        Next
                    End If
                End If

                'Search for home address
                If ourContact.PostalAddresses.Count > 0 Then
                    ' Only the first address with the home rel is synced. k3 holds its index, and
                    ' extr records whether one was found, because k3 alone would default to 0 and
                    ' point at an unrelated address.
                    Dim extr As Boolean = False
                    Dim k3 As Integer
                    For j3 As Integer = 0 To ourContact.PostalAddresses.Count - 1
                        If ourContact.PostalAddresses(j3).Rel = "http://schemas.google.com/g/2005#home" Then
                            k3 = j3
                            extr = True
                            Exit For
                        End If
                    Next

                    If extr = True Then 'Extracted is true


                        ' addhome is the display text written to FormattedAddress at the end of
                        ' this block. It holds the street, a line break, then city, a comma only
                        ' when both city and state exist, state, a space and the postal code, a
                        ' line break, and the country. For example "1 Elm St", "Town", "ST",
                        ' "12345", "Land" give "1 Elm St" CRLF "Town,ST 12345" CRLF "Land". The
                        ' second break is always added, and the PO box is never included.
                        Dim addhome As String = ""
                        If HomeAddressStreet <> "" Then addhome = HomeAddressStreet & vbNewLine
                        If HomeAddressCity <> "" Then addhome = addhome & HomeAddressCity
                        If HomeAddressCity <> "" And HomeAddressState <> "" Then addhome = addhome & ","
                        If HomeAddressState <> "" Then addhome = addhome & HomeAddressState
                        If HomeAddressPostalCode <> "" Then addhome = addhome & " " & HomeAddressPostalCode
                        addhome = addhome & vbNewLine
                        If HomeAddressCountry <> "" Then addhome = addhome & HomeAddressCountry
                        'Street
                        If HomeAddressStreet <> "" And HomeAddressStreet IsNot Nothing Then
                            'Search if street exists
                            If ourContact.PostalAddresses(k3).Street <> "" And ourContact.PostalAddresses(k3).Street IsNot Nothing Then
                                ' Every address field follows the same pattern. A non-empty local
                                ' value replaces the online one only if they still differ after
                                ' trimming and dropping CR characters, and it fills in an empty
                                ' online field. An empty local value clears a non-empty online
                                ' field. Each write sets nts.
                                If ourContact.PostalAddresses(k3).Street.TrimEnd.TrimStart.Replace(vbCr, "") <> HomeAddressStreet.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                    ourContact.PostalAddresses(k3).Street = HomeAddressStreet
                                    nts = 1
                                End If
                            Else
                                ourContact.PostalAddresses(k3).Street = HomeAddressStreet
                                nts = 1
                            End If

                        Else
                            If ourContact.PostalAddresses(k3).Street <> "" And ourContact.PostalAddresses(k3).Street IsNot Nothing Then
                                ourContact.PostalAddresses(k3).Street = "" : nts = 1
                            End If
                        End If

                        'City
                        If HomeAddressCity <> "" And HomeAddressCity IsNot Nothing Then
                            'Search if city exists
                            If ourContact.PostalAddresses(k3).City <> "" And ourContact.PostalAddresses(k3).City IsNot Nothing Then
                                If ourContact.PostalAddresses(k3).City.TrimEnd.TrimStart.Replace(vbCr, "") <> HomeAddressCity.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                    ourContact.PostalAddresses(k3).City = HomeAddressCity
                                    nts = 1
                                End If
                            Else
                                ourContact.PostalAddresses(k3).City = HomeAddressCity
                                nts = 1
                            End If

                        Else
                            If ourContact.PostalAddresses(k3).City <> "" And ourContact.PostalAddresses(k3).City IsNot Nothing Then
                                ourContact.PostalAddresses(k3).City = "" : nts = 1
                            End If
                        End If

                        'PostalCode
                        If HomeAddressPostalCode <> "" And HomeAddressPostalCode IsNot Nothing Then

                            'Search if postal code  exists
                            If ourContact.PostalAddresses(k3).Postcode <> "" And ourContact.PostalAddresses(k3).Postcode IsNot Nothing Then
                                If ourContact.PostalAddresses(k3).Postcode.TrimEnd.TrimStart.Replace(vbCr, "") <> HomeAddressPostalCode.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                    ourContact.PostalAddresses(k3).Postcode = HomeAddressPostalCode
                                    nts = 1
                                End If
                            Else
                                ourContact.PostalAddresses(k3).Postcode = HomeAddressPostalCode
                                nts = 1
                            End If

                        Else
                            If ourContact.PostalAddresses(k3).Postcode <> "" And ourContact.PostalAddresses(k3).Postcode IsNot Nothing Then
                                ourContact.PostalAddresses(k3).Postcode = "" : nts = 1
                            End If
                        End If

                        'Pobox
                        If HomeAddressPostOfficeBox <> "" And HomeAddressPostOfficeBox IsNot Nothing Then
                            'Search if po box exists
                            If ourContact.PostalAddresses(k3).Pobox <> "" And ourContact.PostalAddresses(k3).Pobox IsNot Nothing Then
                                If ourContact.PostalAddresses(k3).Pobox.TrimEnd.TrimStart.Replace(vbCr, "") <> HomeAddressPostOfficeBox.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                    ourContact.PostalAddresses(k3).Pobox = HomeAddressPostOfficeBox
                                    nts = 1
                                End If
                            Else
                                ourContact.PostalAddresses(k3).Pobox = HomeAddressPostOfficeBox
                                nts = 1
                            End If

                        Else
                            If ourContact.PostalAddresses(k3).Pobox <> "" And ourContact.PostalAddresses(k3).Pobox IsNot Nothing Then
                                ourContact.PostalAddresses(k3).Pobox = "" : nts = 1
                            End If
                        End If

                        'State/Region
                        If HomeAddressState <> "" And HomeAddressState IsNot Nothing Then
                            'Search if state exists 
                            If ourContact.PostalAddresses(k3).Region <> "" And ourContact.PostalAddresses(k3).Region IsNot Nothing Then
                                If ourContact.PostalAddresses(k3).Region.TrimEnd.TrimStart.Replace(vbCr, "") <> HomeAddressState.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                    ourContact.PostalAddresses(k3).Region = HomeAddressState
                                    nts = 1
                                End If
                            Else
                                ourContact.PostalAddresses(k3).Region = HomeAddressState
                                nts = 1
                            End If

                        Else
                            If ourContact.PostalAddresses(k3).Region <> "" And ourContact.PostalAddresses(k3).Region IsNot Nothing Then
                                ourContact.PostalAddresses(k3).Region = "" : nts = 1
                            End If
                        End If

                        'Country 
                        If HomeAddressCountry <> "" And HomeAddressCountry IsNot Nothing Then
                            'Search if country exists
                            If ourContact.PostalAddresses(k3).Country <> "" And ourContact.PostalAddresses(k3).Country IsNot Nothing Then
                                If ourContact.PostalAddresses(k3).Country.TrimEnd.TrimStart.Replace(vbCr, "") <> HomeAddressCountry.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                    ourContact.PostalAddresses(k3).Country = HomeAddressCountry
                                    nts = 1
                                End If
                            Else
                                ourContact.PostalAddresses(k3).Country = HomeAddressCountry
                                nts = 1
                            End If

                        Else
                            If ourContact.PostalAddresses(k3).Country <> "" And ourContact.PostalAddresses(k3).Country IsNot Nothing Then
                                ourContact.PostalAddresses(k3).Country = "" : nts = 1
                            End If
                        End If

                        ' nts is shared with every section above, so FormattedAddress is rebuilt
                        ' whenever anything on the contact has changed so far, not only when a
                        ' home address field changed. For example, changed notes with an identical
                        ' home address still rewrite this text from addhome.
                        If nts = 1 Then ourContact.PostalAddresses(k3).FormattedAddress = addhome

                    Else

                        ' The contact has addresses online, but none with the home rel. A new home
                        ' address is built from the non-empty local fields, and cntadd records
                        ' whether at least one was set, so an all-empty local home address adds
                        ' nothing. This new entry gets no FormattedAddress.
                        Dim addht As New Google.GData.Extensions.StructuredPostalAddress
                        Dim cntadd As Integer = 0
                        If HomeAddressStreet IsNot Nothing And HomeAddressStreet <> "" Then
                            addht.Street = HomeAddressStreet
                            cntadd = 1
                        End If
                        If HomeAddressCity IsNot Nothing And HomeAddressCity <> "" Then
                            addht.City = HomeAddressCity
                            cntadd = 1
                        End If
                        If HomeAddressPostalCode IsNot Nothing And HomeAddressPostalCode <> "" Then
                            addht.Postcode = HomeAddressPostalCode
                            cntadd = 1
                        End If
                        If HomeAddressPostOfficeBox IsNot Nothing And HomeAddressPostOfficeBox <> "" Then
                            addht.Pobox = HomeAddressPostOfficeBox
                            cntadd = 1
                        End If
                        If HomeAddressState IsNot Nothing And HomeAddressState <> "" Then
                            addht.Region = HomeAddressState
                            cntadd = 1
                        End If
                        If HomeAddressCountry IsNot Nothing And HomeAddressCountry <> "" Then
                            addht.Country = HomeAddressCountry
                            cntadd = 1
                        End If

                        If cntadd = 1 Then
                            addht.Rel = "http://schemas.google.com/g/2005#home"
                            ourContact.PostalAddresses.Add(addht)
                            nts = 1
                        End If

                    End If

                Else 'No address in Google Contact
                    ' There are no addresses online at all, so the same build-and-add runs. Once a
                    ' home address is added here, PostalAddresses is no longer empty, so the
                    ' business block below goes through its search and, finding no work entry,
                    ' takes its own add-new path.
                    Dim addht As New Google.GData.Extensions.StructuredPostalAddress
                    Dim cntadd As Integer = 0
                    If HomeAddressStreet IsNot Nothing And HomeAddressStreet <> "" Then
                        addht.Street = HomeAddressStreet
                        cntadd = 1
                    End If
                    If HomeAddressCity IsNot Nothing And HomeAddressCity <> "" Then
                        addht.City = HomeAddressCity
                        cntadd = 1
                    End If
                    If HomeAddressPostalCode IsNot Nothing And HomeAddressPostalCode <> "" Then
                        addht.Postcode = HomeAddressPostalCode
                        cntadd = 1
                    End If
                    If HomeAddressPostOfficeBox IsNot Nothing And HomeAddressPostOfficeBox <> "" Then
                        addht.Pobox = HomeAddressPostOfficeBox
                        cntadd = 1
                    End If
                    If HomeAddressState IsNot Nothing And HomeAddressState <> "" Then
                        addht.Region = HomeAddressState
                        cntadd = 1
                    End If
                    If HomeAddressCountry IsNot Nothing And HomeAddressCountry <> "" Then
                        addht.Country = HomeAddressCountry
                        cntadd = 1
                    End If

                    If cntadd = 1 Then
                        addht.Rel = "http://schemas.google.com/g/2005#home"
                        ourContact.PostalAddresses.Add(addht)
                        nts = 1
                    End If
                End If

                ' The business block repeats the home logic with the work rel and index k4. It
                ' runs after the home block, so it sees any home address that block just added,
                ' and nts may already be 1 from any earlier section.
                If ourContact.PostalAddresses.Count > 0 Then
                    Dim extr1 As Boolean = False
                    Dim k4 As Integer
                    For j3 As Integer = 0 To ourContact.PostalAddresses.Count - 1
                        If ourContact.PostalAddresses(j3).Rel = "http://schemas.google.com/g/2005#work" Then
                            k4 = j3
                            extr1 = True
                            Exit For
                        End If
                    Next

                    If extr1 = True Then 'Extracted is true

                        ' addbusi is laid out exactly like addhome but from the business fields.
                        ' For example, only a city "Town" and a country "Land" give "Town" CRLF
                        ' "Land".
                        Dim addbusi As String = ""
                        If BusinessAddressStreet <> "" Then addbusi = BusinessAddressStreet & vbNewLine
                        If BusinessAddressCity <> "" Then addbusi = addbusi & BusinessAddressCity
                        If BusinessAddressCity <> "" And BusinessAddressState <> "" Then addbusi = addbusi & ","
                        If BusinessAddressState <> "" Then addbusi = addbusi & BusinessAddressState
                        If BusinessAddressPostalCode <> "" Then addbusi = addbusi & " " & BusinessAddressPostalCode
                        addbusi = addbusi & vbNewLine
                        If BusinessAddressCountry <> "" Then addbusi = addbusi & BusinessAddressCountry

                        'Street
                        If BusinessAddressStreet <> "" And BusinessAddressStreet IsNot Nothing Then
                            'Search if street exists
                            If ourContact.PostalAddresses(k4).Street <> "" And ourContact.PostalAddresses(k4).Street IsNot Nothing Then
                                If ourContact.PostalAddresses(k4).Street.TrimEnd.TrimStart.Replace(vbCr, "") <> BusinessAddressStreet.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                    ourContact.PostalAddresses(k4).Street = BusinessAddressStreet
                                    nts = 1
                                End If
                            Else
                                ourContact.PostalAddresses(k4).Street = BusinessAddressStreet
                                nts = 1
                            End If

                        Else
                            If ourContact.PostalAddresses(k4).Street <> "" And ourContact.PostalAddresses(k4).Street IsNot Nothing Then
                                ourContact.PostalAddresses(k4).Street = "" : nts = 1
                            End If
                        End If

                        'City
                        If BusinessAddressCity <> "" And BusinessAddressCity IsNot Nothing Then
                            'Search if city exists
                            If ourContact.PostalAddresses(k4).City <> "" And ourContact.PostalAddresses(k4).City IsNot Nothing Then
                                If ourContact.PostalAddresses(k4).City.TrimEnd.TrimStart.Replace(vbCr, "") <> BusinessAddressCity.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                    ourContact.PostalAddresses(k4).City = BusinessAddressCity
                                    nts = 1
                                End If
                            Else
                                ourContact.PostalAddresses(k4).City = BusinessAddressCity
                                nts = 1
                            End If

                        Else
                            If ourContact.PostalAddresses(k4).City <> "" And ourContact.PostalAddresses(k4).City IsNot Nothing Then
                                ourContact.PostalAddresses(k4).City = "" : nts = 1
                            End If
                        End If

                        'PostalCode
                        If BusinessAddressPostalCode <> "" And BusinessAddressPostalCode IsNot Nothing Then
                            'Search if postal code  exists
                            If ourContact.PostalAddresses(k4).Postcode <> "" And ourContact.PostalAddresses(k4).Postcode IsNot Nothing Then
                                If ourContact.PostalAddresses(k4).Postcode.TrimEnd.TrimStart.Replace(vbCr, "") <> BusinessAddressPostalCode.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                    ourContact.PostalAddresses(k4).Postcode = BusinessAddressPostalCode
                                    nts = 1
                                End If
                            Else
                                ourContact.PostalAddresses(k4).Postcode = BusinessAddressPostalCode
                                nts = 1
                            End If

                        Else
                            If ourContact.PostalAddresses(k4).Postcode <> "" And ourContact.PostalAddresses(k4).Postcode IsNot Nothing Then
                                ourContact.PostalAddresses(k4).Postcode = "" : nts = 1
                            End If
                        End If

                        'Pobox
                        If BusinessAddressPostOfficeBox <> "" And BusinessAddressPostOfficeBox IsNot Nothing Then
                            'Search if po box exists
                            If ourContact.PostalAddresses(k4).Pobox <> "" And ourContact.PostalAddresses(k4).Pobox IsNot Nothing Then
                                If ourContact.PostalAddresses(k4).Pobox.TrimEnd.TrimStart.Replace(vbCr, "") <> BusinessAddressPostOfficeBox.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                    ourContact.PostalAddresses(k4).Pobox = BusinessAddressPostOfficeBox
                                    nts = 1
                                End If
                            Else
                                ourContact.PostalAddresses(k4).Pobox = BusinessAddressPostOfficeBox
                                nts = 1
                            End If

                        Else
                            If ourContact.PostalAddresses(k4).Pobox <> "" And ourContact.PostalAddresses(k4).Pobox IsNot Nothing Then
                                ourContact.PostalAddresses(k4).Pobox = "" : nts = 1
                            End If
                        End If

                        'State/Region
                        If BusinessAddressState <> "" And BusinessAddressState IsNot Nothing Then
                            'Search if state exists
                            If ourContact.PostalAddresses(k4).Region <> "" And ourContact.PostalAddresses(k4).Region IsNot Nothing Then
                                If ourContact.PostalAddresses(k4).Region.TrimEnd.TrimStart.Replace(vbCr, "") <> BusinessAddressState.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                    ourContact.PostalAddresses(k4).Region = BusinessAddressState
                                    nts = 1
                                End If
                            Else
                                ourContact.PostalAddresses(k4).Region = BusinessAddressState
                                nts = 1
                            End If

                        Else
                            If ourContact.PostalAddresses(k4).Region <> "" And ourContact.PostalAddresses(k4).Region IsNot Nothing Then
                                ourContact.PostalAddresses(k4).Region = "" : nts = 1
                            End If
                        End If

                        'Country 
                        If BusinessAddressCountry <> "" And BusinessAddressCountry IsNot Nothing Then

                            'Search if country exists
                            If ourContact.PostalAddresses(k4).Country <> "" And ourContact.PostalAddresses(k4).Country IsNot Nothing Then
                                If ourContact.PostalAddresses(k4).Country.TrimEnd.TrimStart.Replace(vbCr, "") <> BusinessAddressCountry.TrimEnd.TrimStart.Replace(vbCr, "") Then
                                    ourContact.PostalAddresses(k4).Country = BusinessAddressCountry
                                    nts = 1
                                End If
                            Else
                                ourContact.PostalAddresses(k4).Country = BusinessAddressCountry
                                nts = 1
                            End If

                        Else
                            If ourContact.PostalAddresses(k4).Country <> "" And ourContact.PostalAddresses(k4).Country IsNot Nothing Then
                                ourContact.PostalAddresses(k4).Country = "" : nts = 1
                            End If
                        End If

                        ' As with the home address, the work FormattedAddress is rebuilt whenever
                        ' nts is set. That includes changes made by the home address block just
                        ' above, even if no business field changed.
                        If nts = 1 Then ourContact.PostalAddresses(k4).FormattedAddress = addbusi

                    Else

                        Dim addht As New Google.GData.Extensions.StructuredPostalAddress
                        Dim cntadd As Integer = 0
                        If BusinessAddressStreet IsNot Nothing And BusinessAddressStreet <> "" Then
                            addht.Street = BusinessAddressStreet
                            cntadd = 1
                        End If
                        If BusinessAddressCity IsNot Nothing And BusinessAddressCity <> "" Then
                            addht.City = BusinessAddressCity
                            cntadd = 1
                        End If
                        If BusinessAddressPostalCode IsNot Nothing And BusinessAddressPostalCode <> "" Then
                            addht.Postcode = BusinessAddressPostalCode
                            cntadd = 1
                        End If
                        If BusinessAddressPostOfficeBox IsNot Nothing And BusinessAddressPostOfficeBox <> "" Then
                            addht.Pobox = BusinessAddressPostOfficeBox
                            cntadd = 1
                        End If
                        If BusinessAddressState IsNot Nothing And BusinessAddressState <> "" Then
                            addht.Region = BusinessAddressState
                            cntadd = 1
                        End If
                        If BusinessAddressCountry IsNot Nothing And BusinessAddressCountry <> "" Then
                            addht.Country = BusinessAddressCountry
                            cntadd = 1
                        End If

                        If cntadd = 1 Then
                            addht.Rel = "http://schemas.google.com/g/2005#work"
                            ourContact.PostalAddresses.Add(addht)
                            nts = 1
                        End If

                    End If

                Else  'No address in Google Contact
                    Dim addht As New Google.GData.Extensions.StructuredPostalAddress
                    Dim cntadd As Integer = 0
                    If BusinessAddressStreet IsNot Nothing And BusinessAddressStreet <> "" Then
                        addht.Street = BusinessAddressStreet
                        cntadd = 1
                    End If
                    If BusinessAddressCity IsNot Nothing And BusinessAddressCity <> "" Then
                        addht.City = BusinessAddressCity
                        cntadd = 1
                    End If
                    If BusinessAddressPostalCode IsNot Nothing And BusinessAddressPostalCode <> "" Then
                        addht.Postcode = BusinessAddressPostalCode
                        cntadd = 1
                    End If
                    If BusinessAddressPostOfficeBox IsNot Nothing And BusinessAddressPostOfficeBox <> "" Then
                        addht.Pobox = BusinessAddressPostOfficeBox
                        cntadd = 1
                    End If
                    If BusinessAddressState IsNot Nothing And BusinessAddressState <> "" Then
                        addht.Region = BusinessAddressState
                        cntadd = 1
                    End If
                    If BusinessAddressCountry IsNot Nothing And BusinessAddressCountry <> "" Then
                        addht.Country = BusinessAddressCountry
                        cntadd = 1
                    End If

                    If cntadd = 1 Then
                        addht.Rel = "http://schemas.google.com/g/2005#work"
                        ourContact.PostalAddresses.Add(addht)
                        nts = 1
                    End If
                End If

                'Mobile
                If MobileNumber <> "" And MobileNumber IsNot Nothing Then
                    ' Only the first phone entry with the mobile rel is matched. Its Value is
                    ' compared exactly, with no trimming on the online side, so an online "555
                    ' 1234 " differs from a local "555 1234" and is overwritten. If there is no
                    ' mobile entry, one is appended.
                    Dim cfd As Boolean = False
                    Dim ptr As Integer
                    For j As Integer = 0 To ourContact.Phonenumbers.Count - 1
                        If ourContact.Phonenumbers(j).Rel = "http://schemas.google.com/g/2005#mobile" Then
                            cfd = True
                            ptr = j
                            Exit For
                        End If
                    Next

                    If cfd = True Then
                        If ourContact.Phonenumbers(ptr).Value <> MobileNumber Then
                            ourContact.Phonenumbers(ptr).Value = MobileNumber
                            nts = 1
                        End If
                    Else
                        Dim ph As New PhoneNumber
                        ph.Value = MobileNumber
                        ph.Rel = "http://schemas.google.com/g/2005#mobile"
                        ourContact.Phonenumbers.Add(ph)
                        nts = 1
                    End If

                Else
                    ' An empty local mobile removes only the first mobile entry. Any further
                    ' entries with the mobile rel stay.
                    Dim cfd As Boolean = False
                    Dim ptr As Integer
                    For j As Integer = 0 To ourContact.Phonenumbers.Count - 1
                        If ourContact.Phonenumbers(j).Rel = "http://schemas.google.com/g/2005#mobile" Then
                            cfd = True
                            ptr = j
                            Exit For
                        End If
                    Next

                    If cfd = True Then
                        ourContact.Phonenumbers.RemoveAt(ptr)
                        nts = 1
                    End If
                End If

                ' An empty Home 1 takes Home 2's number, as Gmail has no empty first home number.
                If Home1Telephone = "" Then
                    Home1Telephone = Home2Telephone
                    Home2Telephone = ""
                End If
                'Home 1
                If Home1Telephone <> "" And Home1Telephone IsNot Nothing Then
                    ' Home 1 is the first phone entry with the home rel. It is updated, appended
                    ' or removed by the same rule as the mobile.
                    Dim cfd As Boolean = False
                    Dim ptr As Integer
                    For j As Integer = 0 To ourContact.Phonenumbers.Count - 1
                        If ourContact.Phonenumbers(j).Rel = "http://schemas.google.com/g/2005#home" Then
                            cfd = True
                            ptr = j
                            Exit For
                        End If
                    Next

                    If cfd = True Then
                        If ourContact.Phonenumbers(ptr).Value <> Home1Telephone Then
                            ourContact.Phonenumbers(ptr).Value = Home1Telephone
                            nts = 1
                        End If
                    Else
                        Dim ph As New PhoneNumber
                        ph.Value = Home1Telephone
                        ph.Rel = "http://schemas.google.com/g/2005#home"
                        ourContact.Phonenumbers.Add(ph)
                        nts = 1
                    End If
                Else
                    Dim cfd As Boolean = False
                    Dim ptr As Integer
                    For j As Integer = 0 To ourContact.Phonenumbers.Count - 1
                        If ourContact.Phonenumbers(j).Rel = "http://schemas.google.com/g/2005#home" Then
                            cfd = True
                            ptr = j
                            Exit For
                        End If
                    Next

                    If cfd = True Then
                        ourContact.Phonenumbers.RemoveAt(ptr)
                        nts = 1
                    End If
                End If

                'Home 2
                If Home2Telephone <> "" And Home2Telephone IsNot Nothing Then
                    ' Home 2 is the second home-rel entry in the list as the Home 1 step left it.
                    ' For entries home A, work B, home C, Home 1 is A and Home 2 is C. When no
                    ' second entry exists, the appended one becomes second. The swap above
                    ' guarantees Home1Telephone is non-empty whenever Home2Telephone is, so a
                    ' first home entry always exists by then.
                    Dim cfd As Boolean = False
                    Dim ctr As Integer = 0
                    Dim ptr As Integer
                    For j As Integer = 0 To ourContact.Phonenumbers.Count - 1
                        If ourContact.Phonenumbers(j).Rel = "http://schemas.google.com/g/2005#home" Then
                            ctr = ctr + 1
                            If ctr = 2 Then
                                cfd = True
                                ptr = j
                                Exit For
                            End If
                        End If
                    Next

                    If cfd = True Then
                        If ourContact.Phonenumbers(ptr).Value <> Home2Telephone Then
                            ourContact.Phonenumbers(ptr).Value = Home2Telephone
                            nts = 1
                        End If
                    Else
                        Dim ph As New PhoneNumber
                        ph.Value = Home2Telephone
                        ph.Rel = "http://schemas.google.com/g/2005#home"
                        ourContact.Phonenumbers.Add(ph)
                        nts = 1
                    End If
                Else
                    ' An empty Home 2 removes the second home-rel entry if there is one. The first
                    ' entry and any third one are kept.
                    Dim cfd As Boolean = False
                    Dim ptr As Integer
                    Dim ctr As Integer = 0
                    For j As Integer = 0 To ourContact.Phonenumbers.Count - 1
                        If ourContact.Phonenumbers(j).Rel = "http://schemas.google.com/g/2005#home" Then
                            ctr = ctr + 1
                            If ctr = 2 Then
                                cfd = True
                                ptr = j
                                Exit For
                            End If
                        End If
                    Next

                    If cfd = True Then
                        ourContact.Phonenumbers.RemoveAt(ptr)
                        nts = 1
                    End If
                End If

                ' An empty Work 1 takes Work 2's number, as Gmail has no empty first work number.
                If Business1Telephone = "" Then
                    Business1Telephone = Business2Telephone
                    Business2Telephone = ""
                End If
                'Work 1
                If Business1Telephone <> "" And Business1Telephone IsNot Nothing Then
                    ' Work 1 and Work 2 mirror Home 1 and Home 2 with the work rel. The first
                    ' work-rel phone is Work 1, and the second one, counted after the Work 1 step,
                    ' is Work 2.
                    Dim cfd As Boolean = False
                    Dim ptr As Integer
                    For j As Integer = 0 To ourContact.Phonenumbers.Count - 1
                        If ourContact.Phonenumbers(j).Rel = "http://schemas.google.com/g/2005#work" Then
                            cfd = True
                            ptr = j
                            Exit For
                        End If
                    Next

                    If cfd = True Then
                        If ourContact.Phonenumbers(ptr).Value <> Business1Telephone Then
                            ourContact.Phonenumbers(ptr).Value = Business1Telephone
                            nts = 1
                        End If
                    Else
                        Dim ph As New PhoneNumber
                        ph.Value = Business1Telephone
                        ph.Rel = "http://schemas.google.com/g/2005#work"
                        ourContact.Phonenumbers.Add(ph)
                        nts = 1
                    End If
                Else
                    Dim cfd As Boolean = False
                    Dim ptr As Integer
                    For j As Integer = 0 To ourContact.Phonenumbers.Count - 1
                        If ourContact.Phonenumbers(j).Rel = "http://schemas.google.com/g/2005#work" Then
                            cfd = True
                            ptr = j
                            Exit For
                        End If
                    Next

                    If cfd = True Then
                        ourContact.Phonenumbers.RemoveAt(ptr)
                        nts = 1
                    End If
                End If

                'Work 2
                If Business2Telephone <> "" And Business2Telephone IsNot Nothing Then
                    ' Because of the swap above, a non-empty Business2Telephone means
                    ' Business1Telephone is also non-empty. So the Work 1 step has already made
                    ' sure a first work entry exists before a second is looked for or appended.
                    Dim cfd As Boolean = False
                    Dim ctr As Integer = 0
                    Dim ptr As Integer
                    For j As Integer = 0 To ourContact.Phonenumbers.Count - 1
                        If ourContact.Phonenumbers(j).Rel = "http://schemas.google.com/g/2005#work" Then
                            ctr = ctr + 1
                            If ctr = 2 Then
                                cfd = True
                                ptr = j
                                Exit For
                            End If
                        End If
                    Next

                    If cfd = True Then
                        If ourContact.Phonenumbers(ptr).Value <> Business2Telephone Then
                            ourContact.Phonenumbers(ptr).Value = Business2Telephone
                            nts = 1
                        End If
                    Else
                        Dim ph As New PhoneNumber
                        ph.Value = Business2Telephone
                        ph.Rel = "http://schemas.google.com/g/2005#work"
                        ourContact.Phonenumbers.Add(ph)
                        nts = 1
                    End If
                Else
                    Dim cfd As Boolean = False
                    Dim ptr As Integer
                    Dim ctr As Integer = 0
                    For j As Integer = 0 To ourContact.Phonenumbers.Count - 1
                        If ourContact.Phonenumbers(j).Rel = "http://schemas.google.com/g/2005#work" Then
                            ctr = ctr + 1
                            If ctr = 2 Then
                                cfd = True
                                ptr = j
                                Exit For
                            End If
                        End If
                    Next

                    If cfd = True Then
                        ourContact.Phonenumbers.RemoveAt(ptr)
                        nts = 1
                    End If
                End If

                'work fax
                If BusinessFax <> "" And BusinessFax IsNot Nothing Then
                    ' Only the first phone with the work_fax rel is compared, with an exact Value
                    ' match, and it is appended if missing. On a single-line If, every statement
                    ' after Then on that line, including nts = 1, runs only when the condition
                    ' holds.
                    Dim bfx As Boolean = False
                    Dim faxptr As Integer
                    For e As Integer = 0 To ourContact.Phonenumbers.Count - 1
                        If ourContact.Phonenumbers(e).Rel = "http://schemas.google.com/g/2005#work_fax" Then
                            bfx = True
                            faxptr = e : Exit For
                        End If
                    Next
                    If bfx = True Then
                        If ourContact.Phonenumbers(faxptr).Value <> BusinessFax Then
                            ourContact.Phonenumbers(faxptr).Value = BusinessFax : nts = 1
                        End If
                    Else
                        Dim pha As New PhoneNumber
                        pha.Value = BusinessFax
                        pha.Rel = "http://schemas.google.com/g/2005#work_fax" : ourContact.Phonenumbers.Add(pha) : nts = 1
                    End If
                Else
                    ' An empty work fax removes the first work_fax entry. Because the If is on one
                    ' line, nts is set only when something was actually removed.
                    Dim bfx As Boolean = False
                    Dim faxptr As Integer
                    For e As Integer = 0 To ourContact.Phonenumbers.Count - 1
                        If ourContact.Phonenumbers(e).Rel = "http://schemas.google.com/g/2005#work_fax" Then
                            bfx = True
                            faxptr = e : Exit For
                        End If
                    Next
                    If bfx = True Then ourContact.Phonenumbers.RemoveAt(faxptr) : nts = 1
                End If

                'Home Fax
                If HomeFax <> "" And HomeFax IsNot Nothing Then
                    ' Home fax follows the same rules with the home_fax rel: the first matching
                    ' entry is updated or appended when local is non-empty, and removed when local
                    ' is empty.
                    Dim hfx As Boolean = False
                    Dim hfaxptr As Integer
                    For e As Integer = 0 To ourContact.Phonenumbers.Count - 1
                        If ourContact.Phonenumbers(e).Rel = "http://schemas.google.com/g/2005#home_fax" Then
                            hfx = True
                            hfaxptr = e : Exit For
                        End If
                    Next
                    If hfx = True Then
                        If ourContact.Phonenumbers(hfaxptr).Value <> HomeFax Then
                            ourContact.Phonenumbers(hfaxptr).Value = HomeFax : nts = 1
                        End If
                    Else
                        Dim pha As New PhoneNumber
                        pha.Value = HomeFax
                        pha.Rel = "http://schemas.google.com/g/2005#home_fax" : ourContact.Phonenumbers.Add(pha) : nts = 1
                    End If
                Else
                    Dim bfx As Boolean = False
                    Dim faxptr As Integer
                    For e As Integer = 0 To ourContact.Phonenumbers.Count - 1
                        If ourContact.Phonenumbers(e).Rel = "http://schemas.google.com/g/2005#home_fax" Then
                            bfx = True
                            faxptr = e : Exit For
                        End If
                    Next
                    If bfx = True Then ourContact.Phonenumbers.RemoveAt(faxptr) : nts = 1
                End If

                Dim gfnd As Boolean = False

                'Groups Assign
                If CheckBox2.Checked = True And Grpc <> "" And Grpc IsNot Nothing Then
                    Dim Grp1(1000) As String
                    ' "Friends, Work" splits into "Friends" and " Work". Names are trimmed for the
                    ' groupTitles check, but InsGroup and FindRef receive the untrimmed part.
                    Grp1 = Grpc.Split(",")

                    ' Each part of the split is handled on its own. A name not in groupTitles goes
                    ' through InsGroup and then GetGroups before FindRef is called for it. A name
                    ' that is already known goes straight to FindRef.
                    For h As Integer = 0 To Grp1.Length - 1
                        gfnd = False
                        ' Only the first groupCount entries of groupTitles are checked, so
                        ' groupCount must not exceed the length of groupTitles.
                        For g As Integer = 0 To groupCount - 1
                            If Grp1(h).TrimEnd.TrimStart = groupTitles(g).TrimEnd.TrimStart Then
                                gfnd = True
                                Exit For
                            End If
                        Next
                        If gfnd = False Then
                            'Create Group
                            InsGroup(Grp1(h)) : GetGroups()
                        End If
                        Dim gmf2 As Boolean = False
                        For r As Integer = 0 To ourContact.GroupMembership.Count - 1
                            ' The existing memberships are compared with FindRef's reference after
                            ' "/full" becomes "/base" and "https" becomes "http". FindRef is
                            ' called again for each membership checked. The HRef stored below only
                            ' swaps "/full" for "/base" and keeps the scheme that FindRef
                            ' returned.
                            If ourContact.GroupMembership(r).HRef = FindRef(Grp1(h)).Replace("/full", "/base").Replace("https", "http") Then
                                gmf2 = True
                                Exit For
                            End If
                        Next
                        If gmf2 = False Then
                            Dim ght As New Google.GData.Contacts.GroupMembership
                            ght.HRef = FindRef(Grp1(h)).Replace("/full", "/base") : ourContact.GroupMembership.Add(ght) : nts = 1
                        End If
                    Next
                End If

                'Contact Update
                Dim entry1 As Google.Contacts.Contact
                ' cr.Update is called only when nts was set. On a WebException it is tried exactly
                ' once more. A failure of that second call is also a SystemException, so it lands
                ' in the Catch below, where the contact is logged rather than counted.
                If nts = 1 Then
                    Try
                        entry1 = cr.Update(ourContact)
                    Catch we As System.Net.WebException
                        entry1 = cr.Update(ourContact)
                    End Try
                End If

                ' Both counters go up for every matched contact that got this far without an
                ' exception, whether or not an update was sent.
                cnt_run = cnt_run + 1 : CNT_OK = CNT_OK + 1

            Catch exj As SystemException
                ' One log line is written per non-empty address, so a failure on a contact with
                ' all three addresses produces three entries carrying the same message.
                If Email1 <> "" And Email1 IsNot Nothing Then
                    WriteErrorLog(exj.Message & " at the Contact " & Email1)
                End If
                If Email2 <> "" And Email2 IsNot Nothing Then
                    WriteErrorLog(exj.Message & " at the Contact " & Email2)
                End If
                If Email3 <> "" And Email3 IsNot Nothing Then
                    WriteErrorLog(exj.Message & " at the Contact " & Email3)
                End If
            End Try


        Else 'No Contact in Gmail
            Try

                ' The insert path starts from an empty Contact. Every field added below sets nts,
                ' and nts decides at the end between queuing the contact and only counting it.
                Dim newContact As New Google.Contacts.Contact
                Dim nts As Integer = 0
                If notes IsNot Nothing And notes <> "" Then
                    newContact.Content = notes : nts = 1
                End If
                Dim newOrg As New Google.GData.Extensions.Organization
                Dim cnts As Integer = 0
                ' Each single-line If sets cnts only when its own condition holds. A company fills
                ' both Name and Label. With only a title, the label falls back to the title below,
                ' so jobti "Engineer" and comp "" give Title and Label "Engineer".
                If jobti IsNot Nothing And jobti <> "" Then newOrg.Title = jobti : cnts = 1
                If comp IsNot Nothing And comp <> "" Then newOrg.Name = comp : newOrg.Label = comp : cnts = 1

                If cnts = 1 Then
                    If (comp = "" Or comp = Nothing) And jobti <> "" And jobti IsNot Nothing Then
                        newOrg.Label = jobti
                    End If
                    newContact.Organizations.Add(newOrg) : nts = 1
                End If

                ' The rels match the update path: home for Email1 and work for Email2 and Email3.
                ' A later sync of the same contact therefore finds these addresses already present
                ' and adds no duplicates.
                If Email1 <> "" And Email1 IsNot Nothing Then
                    Dim eadd As New EMail(Email1)
                    eadd.Rel = "http://schemas.google.com/g/2005#home"
                    newContact.Emails.Add(eadd) : nts = 1
                End If
                If Email2 <> "" And Email2 IsNot Nothing Then
                    Dim eadd1 As New EMail(Email2)
                    eadd1.Rel = "http://schemas.google.com/g/2005#work"
                    newContact.Emails.Add(eadd1) : nts = 1
                End If
                If Email3 <> "" And Email3 IsNot Nothing Then
                    Dim eadd2 As New EMail(Email3)
                    eadd2.Rel = "http://schemas.google.com/g/2005#work"
                    newContact.Emails.Add(eadd2) : nts = 1
                End If
                ' The web page uses the same "home-page" Rel that the update path searches for, so
                ' a later sync compares against this entry instead of adding another.
                If webpage <> "" And webpage IsNot Nothing Then
                    Dim web As New Website
                    web.HRef = webpage
                    web.Rel = "home-page"
                    newContact.ContactEntry.Websites.Add(web) : nts = 1
                End If

                ' The home and work addresses are built separately. Each is added only if at least
                ' one of its own fields is non-empty, and neither gets a FormattedAddress here,
                ' unlike in the update path.
                Dim addh As New Google.GData.Extensions.StructuredPostalAddress
                Dim cntadd As Integer = 0
                If HomeAddressStreet IsNot Nothing And HomeAddressStreet <> "" Then
                    addh.Street = HomeAddressStreet
                    cntadd = 1
                End If
                If HomeAddressCity IsNot Nothing And HomeAddressCity <> "" Then
                    addh.City = HomeAddressCity
                    cntadd = 1
                End If
                If HomeAddressPostalCode IsNot Nothing And HomeAddressPostalCode <> "" Then
                    addh.Postcode = HomeAddressPostalCode
                    cntadd = 1
                End If
                If HomeAddressPostOfficeBox IsNot Nothing And HomeAddressPostOfficeBox <> "" Then
                    addh.Pobox = HomeAddressPostOfficeBox
                    cntadd = 1
                End If
                If HomeAddressState IsNot Nothing And HomeAddressState <> "" Then
                    addh.Region = HomeAddressState
                    cntadd = 1
                End If
                If HomeAddressCountry IsNot Nothing And HomeAddressCountry <> "" Then
                    addh.Country = HomeAddressCountry
                    cntadd = 1
                End If

                If cntadd = 1 Then
                    addh.Rel = "http://schemas.google.com/g/2005#home"
                    newContact.PostalAddresses.Add(addh) : nts = 1
                End If

                Dim cntadd1 As Integer = 0
                Dim addhw As New Google.GData.Extensions.StructuredPostalAddress
                If BusinessAddressStreet IsNot Nothing And BusinessAddressStreet <> "" Then
                    addhw.Street = BusinessAddressStreet
                    cntadd1 = 1
                End If
                If BusinessAddressCity IsNot Nothing And BusinessAddressCity <> "" Then
                    addhw.City = BusinessAddressCity
                    cntadd1 = 1
                End If
                If BusinessAddressPostalCode IsNot Nothing And BusinessAddressPostalCode <> "" Then
                    addhw.Postcode = BusinessAddressPostalCode
                    cntadd1 = 1
                End If
                If BusinessAddressPostOfficeBox IsNot Nothing And BusinessAddressPostOfficeBox <> "" Then
                    addhw.Pobox = BusinessAddressPostOfficeBox
                    cntadd1 = 1
                End If
                If BusinessAddressState IsNot Nothing And BusinessAddressState <> "" Then
                    addhw.Region = BusinessAddressState
                    cntadd1 = 1
                End If
                If BusinessAddressCountry IsNot Nothing And BusinessAddressCountry <> "" Then
                    addhw.Country = BusinessAddressCountry
                    cntadd1 = 1
                End If

                If cntadd1 = 1 Then
                    addhw.Rel = "http://schemas.google.com/g/2005#work"
                    newContact.PostalAddresses.Add(addhw) : nts = 1
                End If

                If MobileNumber <> "" And MobileNumber IsNot Nothing Then
                    Dim ph As New PhoneNumber
                    ph.Value = MobileNumber
                    ph.Rel = "http://schemas.google.com/g/2005#mobile"
                    newContact.Phonenumbers.Add(ph) : nts = 1
                End If
                ' Home and work phones are added in order, Home 1 before Home 2 and Work 1 before
                ' Work 2. This lines them up with the first and second positions the update path
                ' looks for. The update path's move of Home 2 into an empty Home 1 does not run
                ' here, so a lone Home 2 is simply added as the only home entry.
                If Home1Telephone <> "" And Home1Telephone IsNot Nothing Then
                    Dim ph As New PhoneNumber
                    ph.Value = Home1Telephone
                    ph.Rel = "http://schemas.google.com/g/2005#home"
                    newContact.Phonenumbers.Add(ph) : nts = 1
                End If
                If Home2Telephone <> "" And Home2Telephone IsNot Nothing Then
                    Dim ph As New PhoneNumber
                    ph.Value = Home2Telephone
                    ph.Rel = "http://schemas.google.com/g/2005#home"
                    newContact.Phonenumbers.Add(ph) : nts = 1
                End If
                If Business1Telephone <> "" And Business1Telephone IsNot Nothing Then
                    Dim ph As New PhoneNumber
                    ph.Value = Business1Telephone
                    ph.Rel = "http://schemas.google.com/g/2005#work"
                    newContact.Phonenumbers.Add(ph) : nts = 1
                End If
                If Business2Telephone <> "" And Business2Telephone IsNot Nothing Then
                    Dim ph As New PhoneNumber
                    ph.Value = Business2Telephone
                    ph.Rel = "http://schemas.google.com/g/2005#work"
                    newContact.Phonenumbers.Add(ph) : nts = 1
                End If

                If BusinessFax <> "" And BusinessFax IsNot Nothing Then
                    Dim ph As New PhoneNumber
                    ph.Value = BusinessFax
                    ph.Rel = "http://schemas.google.com/g/2005#work_fax"
                    newContact.Phonenumbers.Add(ph) : nts = 1
                End If
                If HomeFax <> "" And HomeFax IsNot Nothing Then
                    Dim ph As New PhoneNumber
                    ph.Value = HomeFax
                    ph.Rel = "http://schemas.google.com/g/2005#home_fax"
                    newContact.Phonenumbers.Add(ph) : nts = 1
                End If

                'Groups Add

                Dim gfnd As Boolean = False

                If CheckBox2.Checked = True And Grpc <> "" And Grpc IsNot Nothing Then
                    Dim Grp1(1000) As String
                    Grp1 = Grpc.Split(",")

                    ' A new contact has no memberships yet, so every part of the split list gets a
                    ' membership without a check. A name repeated in Grpc, such as "A,A",
                    ' therefore gets one membership per occurrence.
                    For h As Integer = 0 To Grp1.Length - 1
                        gfnd = False
                        For g As Integer = 0 To groupCount - 1
                            If Grp1(h).TrimEnd.TrimStart = groupTitles(g).TrimEnd.TrimStart Then
                                gfnd = True
                                Exit For
                            End If
                        Next
                        If gfnd = False Then
                            'Create Group
                            InsGroup(Grp1(h)) : GetGroups()
                        End If

                        ' As in the update path, only "/full" is replaced with "/base" in the
                        ' stored reference, and the scheme returned by FindRef is kept.
                        Dim ght As New Google.GData.Contacts.GroupMembership
                        ght.HRef = FindRef(Grp1(h)).Replace("/full", "/base") : newContact.GroupMembership.Add(ght) : nts = 1

                    Next
                End If

                If nts = 1 Then
                    ' The contact is not sent here. It gets insert batch data and is queued in
                    ' newGmailContacts, and the counters for queued contacts are not touched in this
                    ' method.
                    newContact.BatchData = New GDataBatchEntryData("insert", GDataBatchOperationType.insert)
                    newGmailContacts.Add(newContact)
                Else
                    cnt_run = cnt_run + 1 : CNT_OK = CNT_OK + 1
                End If

            Catch ex As SystemException
                ' Failures in the insert path are logged the same way as in the update path, once
                ' per non-empty address. No counter changes, and nothing is queued for a contact
                ' that failed.
                If Email1 <> "" And Email1 IsNot Nothing Then
                    WriteErrorLog(ex.Message & " at the Contact " & Email1)
                End If
                If Email2 <> "" And Email2 IsNot Nothing Then
                    WriteErrorLog(ex.Message & " at the Contact " & Email2)
                End If
                If Email3 <> "" And Email3 IsNot Nothing Then
                    WriteErrorLog(ex.Message & " at the Contact " & Email3)
                End If
            End Try

        End If

    End Sub

End Class
