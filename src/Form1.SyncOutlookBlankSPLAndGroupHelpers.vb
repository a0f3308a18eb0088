' Creates an Outlook contact that carries no name from a set of field values, unless one of its
' email addresses already matches a contact in the chosen folder. It also holds small helpers for
' Google contact groups and trimming. SyncOutlookBlankSPL picks the target folder from ComboBox2
' and searches it for a duplicate. If none is found, it builds, saves and moves the new item,
' updating the form-wide counters cnt_Tote and CNT_OK. FindRef reads the parallel group arrays,
' and InsGroup sends a new group to cr's Insert.
Imports Google.GData.Contacts
Imports Google.Contacts
Imports Google.GData.Client
Imports Google.GData.Extensions
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Outlook
Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Holds 10000 slots (indexes 0 to 9999); unfilled slots stay Nothing, so they never match a
    ''' trimmed title in FindRef.
    ''' </summary>
    Dim groupTitles(9999) As String
    Dim groupSelfUris(9999) As String


    ''' <summary>
    ''' Each parameter maps onto one ContactItem property; Grpc becomes Categories and Pht is the
    ''' picture path given to AddPicture.
    ''' </summary>
    Sub SyncOutlookBlankSPL(ByVal Email1 As String, ByVal Email2 As String, ByVal Email3 As String, ByVal HomeAddress As String, ByVal HomeAddressStreet As String, ByVal HomeAddressCity As String, ByVal HomeAddressPostalCode As String, ByVal HomeAddressPostOfficeBox As String, ByVal HomeAddressState As String, ByVal HomeAddressCountry As String, ByVal BusinessAddress As String, ByVal BusinessAddressStreet As String, ByVal BusinessAddressCity As String, ByVal BusinessAddressPostalCode As String, ByVal BusinessAddressPostOfficeBox As String, ByVal BusinessAddressState As String, ByVal BusinessAddressCountry As String, ByVal MobileNumber As String, ByVal Home1Telephone As String, ByVal Home2Telephone As String, ByVal Business1Telephone As String, ByVal Business2Telephone As String, ByVal HomeFax As String, ByVal BusinessFax As String, ByVal webpage As String, ByVal jobti As String, ByVal comp As String, ByVal notes As String, ByVal Grpc As String, ByVal Pht As String)

        Dim contact As Outlook.ContactItem
        Dim fs1 As Outlook.MAPIFolder
        Dim dw As Boolean
        Dim Grpw As String() = New String(2) {}
        Dim fso As Outlook.MAPIFolder
        Dim ns As Outlook.NameSpace


        Try

            ' If the existing Outlook session fails with a COM error, a fresh Outlook.Application
            ' is created and the namespace is requested again.
            ns = app.GetNamespace("MAPI")
        Catch In1 As System.Runtime.InteropServices.COMException
            app = New Outlook.Application
            ns = app.GetNamespace("MAPI")

        End Try


        dw = False

        If (ComboBox2.Text = "All Contacts") Then

            fso = ns.GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderContacts)

        Else
            ' Any ComboBox2 text other than "All Contacts" is split on commas, and its first two
            ' parts are passed to GetFolderFromID as entry ID and store ID.
            Grpw = ComboBox2.Text.Split(",")

            fso = ns.GetFolderFromID(Grpw(0), Grpw(1))

        End If

        ' With no address there is nothing to deduplicate on, so the contact is logged and
        ' skipped.
        If (Email1 = "" And Email2 = "" And Email3 = "") Then

            WriteErrorLog("  Contact Failed due to No Email and No Name..")
            Exit Sub
        End If

        ' Quotes are doubled for the Find filter, so o'b@x becomes o''b@x; any exception here is
        ' swallowed, leaving dw False so a new contact is created.
        Try
            contact = Nothing
            If Email1 <> "" Then contact = TryCast(fso.Items.Find("[Email1Address] = '" & Replace(Email1, "'", "''") & "'"), Outlook.ContactItem)
            ' Each non-empty address is matched only against its own slot. Email2 is searched only
            ' when Email1 finds nothing, and Email3 only when Email2 also finds nothing.
            If (contact IsNot Nothing) Then
                dw = True
            Else
                contact = Nothing

                If (Email2 <> "" Or Email3 <> "") Then
                    If Email2 <> "" Then contact = TryCast(fso.Items.Find("[Email2Address] = '" & Replace(Email2, "'", "''") & "'"), Outlook.ContactItem)

                    If (contact IsNot Nothing) Then
                        dw = True
                    Else

                        contact = Nothing

                        If (Email3 <> "") Then
                            contact = TryCast(fso.Items.Find("[Email3Address] = '" & Replace(Email3, "'", "''") & "'"), Outlook.ContactItem)
                            If (contact IsNot Nothing) Then
                                dw = True
                            End If
                        End If

                    End If

                End If

            End If

        Catch In2 As SystemException
            'ok


        End Try

        Try

            ' When dw is True the matching contact is left untouched and neither counter changes.
            If Not dw Then
                ' cnt_Tote counts attempts, while CNT_OK is raised only after Save and Move
                ' succeed, so a failure leaves cnt_Tote one ahead.
                cnt_Tote = cnt_Tote + 1

                contact = app.CreateItem(Outlook.OlItemType.olContactItem)

                contact.FullName = ""
                contact.JobTitle = jobti
                contact.CompanyName = comp

                contact.Body = notes

                contact.WebPage = webpage

                contact.Email1Address = Email1
                contact.Email2Address = Email2
                contact.Email3Address = Email3


                contact.HomeAddress = HomeAddress
                contact.HomeAddressStreet = HomeAddressStreet
                contact.HomeAddressCity = HomeAddressCity
                contact.HomeAddressPostalCode = HomeAddressPostalCode
                contact.HomeAddressPostOfficeBox = HomeAddressPostOfficeBox
                contact.HomeAddressState = HomeAddressState
                contact.HomeAddressCountry = HomeAddressCountry

                contact.BusinessAddress = BusinessAddress
                contact.BusinessAddressStreet = BusinessAddressStreet
                contact.BusinessAddressCity = BusinessAddressCity
                contact.BusinessAddressPostalCode = BusinessAddressPostalCode
                contact.BusinessAddressPostOfficeBox = BusinessAddressPostOfficeBox
                contact.BusinessAddressState = BusinessAddressState
                contact.BusinessAddressCountry = BusinessAddressCountry

                contact.MobileTelephoneNumber = MobileNumber
                contact.HomeTelephoneNumber = Home1Telephone
                contact.Home2TelephoneNumber = Home2Telephone
                contact.BusinessTelephoneNumber = Business1Telephone
                contact.Business2TelephoneNumber = Business2Telephone
                contact.BusinessFaxNumber = BusinessFax
                contact.HomeFaxNumber = HomeFax
                contact.Categories = Grpc

                ' A Nothing path skips the picture.
                If (Pht Is Nothing = False) Then
                    contact.AddPicture(Pht)
                End If



                ' CreateItem puts the item in the default Contacts folder, so it is saved there
                ' first and moved only when the target folder's EntryID differs.
                contact.Save()

                fs1 = ns.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts)

                If fs1.EntryID <> fso.EntryID Then
                    contact.Move(fso)
                End If


                CNT_OK = CNT_OK + 1

            End If

        Catch In2 As SystemException
            ' If the failure came after Save, the contact may already exist in Outlook even though
            ' the error is logged.
            WriteErrorLog("Error at Inserting New Outlook Contact " & In2.Message)


        End Try

    End Sub


    Function FindRef(ByVal Title As String) As String


        ' Trims both ends so the exact IndexOf match ignores surrounding spaces; a Nothing title
        ' throws here.
        Title = Title.TrimStart.TrimEnd
        Dim ka As String = ""
        Dim Pos As Integer = -1
        ' groupTitles and groupSelfUris are parallel arrays, so a title's reference sits at the same
        ' index. IndexOf is an exact match, which is why the title is trimmed first.
        Pos = Array.IndexOf(groupTitles, Title)


        If (Pos > -1) Then
            ka = groupSelfUris(Pos)
        End If

        ' Returns an empty string when the title is not found.
        Return ka

    End Function


    Sub InsGroup(ByVal Title As String)

        Dim permgrp As New Group
        permgrp.Title = Title
        Dim createdGroup As Group
        ' "default" selects the groups feed of the signed-in Google account.
        Dim folduri = New Uri(Google.GData.Contacts.GroupsQuery.CreateGroupsUri("default"))

        createdGroup = cr.Insert(folduri, permgrp)
    End Sub

    Function TrimSp(ByVal val As String) As String

        Try
            ' Returns Nothing for Nothing input; otherwise, for example, "  a b " becomes "a b".
            If val Is Nothing = False Then

                val = val.TrimStart.TrimEnd
            Else
                Return Nothing

            End If

        Catch In1 As SystemException


        End Try

        Return val

    End Function

End Class
