' Sets up the site's master page, which builds a role-dependent navigation menu and exposes the
' forms-authentication timeout in milliseconds. Content pages can switch the menu off through
' EnableMenu, which is kept in view state. On PreRender, BuildAdminMenu rebuilds the menu on the
' first request, or whenever EnableMenu no longer matches the menu's Enabled state. Rebuilding
' clears the menu and re-adds items according to whether the user is in the "User" and "Admin"
' roles. It then enables or disables both the menu and the login panel together.
Imports System.Web.Security

Public Class Apps_DefaultMaster
    Inherits System.Web.UI.MasterPage
    ''' <summary>
    ''' Holds the forms-authentication timeout in milliseconds, filled in Page_Load; it is public so
    ''' other code can read it after the page loads.
    ''' </summary>
    Public _AuthenticationTimeout As Double = 0

    Public _strHeader As String = "(Dev)"
    Public Property EnableMenu() As Boolean
        Get
            ' On the first read, True is written into view state, so the menu is on by default and
            ' the stored value survives postbacks.
            If (ViewState.Item("enableMenu") Is Nothing) Then
                ViewState.Item("enableMenu") = True
            End If
            Return CType(ViewState.Item("enableMenu"), _
            Boolean)
        End Get
        Set(ByVal Value As Boolean)
            ViewState.Item("enableMenu") = Value

        End Set
    End Property
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Converts the configured timeout to milliseconds, e.g. a 20-minute timeout gives 1200
        ' seconds × 1000 = 1,200,000.
        _AuthenticationTimeout = FormsAuthentication.Timeout.TotalSeconds * 1000
    End Sub
    ''' <summary>
    ''' Enabled switches the whole menu and the login panel, while EnableMenu only decides whether
    ''' top-level items get a NavigateUrl; child items always keep their URLs.
    ''' </summary>
    Private Sub BuildAdminMenu(ByVal Enabled As Boolean)
        ' Clearing first lets PreRender call this again on a postback without adding the same
        ' items twice.
        RadMenu1.Items.Clear()
        Dim Item As Telerik.Web.UI.RadMenuItem

        ' Users outside the "User" role get the full registrant tools; members of that role get
        ' only "Search Registrants" from the Else branch.
        If Not Web.HttpContext.Current.User.IsInRole("User") Then
            Item = New Telerik.Web.UI.RadMenuItem("Scanned Forms")
            If EnableMenu Then
                Item.NavigateUrl = "~/apps/forms/ScannedForms.aspx"
            End If
            RadMenu1.Items.Add(Item)
            Item.GroupSettings.Flow = Telerik.Web.UI.ItemFlow.Horizontal
        End If

        If Not Web.HttpContext.Current.User.IsInRole("User") Then
            Item = New Telerik.Web.UI.RadMenuItem("Registrants")
            If EnableMenu Then Item.NavigateUrl = "~/apps/Search/SearchRegistrants.aspx"
            Item.GroupSettings.Flow = Telerik.Web.UI.ItemFlow.Vertical

            RadMenu1.Items.Add(Item)

            Dim ChildItem As Telerik.Web.UI.RadMenuItem
            ChildItem = New Telerik.Web.UI.RadMenuItem("Administration", "~/apps/Registrants.aspx")
            ChildItem.SkinID = "Web20"
            Item.Items.Add(ChildItem)

            ChildItem = New Telerik.Web.UI.RadMenuItem("New", "~/Apps/forms/NewRegistrant.aspx")
            ChildItem.SkinID = "Web20"
            Item.Items.Add(ChildItem)
            ' Item can be reused safely here because "Registrants" and its children are already in
            ' RadMenu1.
            Item = New Telerik.Web.UI.RadMenuItem("POLST Forms")
            If EnableMenu Then Item.NavigateUrl = "~/apps/POLSTForms.aspx"
            RadMenu1.Items.Add(Item)
        Else
            Item = New Telerik.Web.UI.RadMenuItem("Search Registrants")
            If EnableMenu Then Item.NavigateUrl = "~/apps/Search/SearchRegistrants.aspx"
            Item.GroupSettings.Flow = Telerik.Web.UI.ItemFlow.Vertical
            RadMenu1.Items.Add(Item)
        End If

        Item = New Telerik.Web.UI.RadMenuItem("Call Log")
        If EnableMenu Then Item.NavigateUrl = "~/Apps/Search/CallForms.aspx"
        Item.GroupSettings.Flow = Telerik.Web.UI.ItemFlow.Vertical

        RadMenu1.Items.Add(Item)

        ' "Reports" never gets a NavigateUrl, so it only groups the report links beneath it.
        Item = New Telerik.Web.UI.RadMenuItem("Reports")
        Item.GroupSettings.Flow = Telerik.Web.UI.ItemFlow.Vertical
        ' The six report links below are only for users outside the "User" role; members of that
        ' role see just "Search History By User".
        If Not Web.HttpContext.Current.User.IsInRole("User") Then
            Dim HistoricParticipants As Telerik.Web.UI.RadMenuItem = New Telerik.Web.UI.RadMenuItem("Archived Registrants", "~/Apps/Reports/ArchivedRegistrants.aspx")
            HistoricParticipants.SkinID = "Web20"
            Item.Items.Add(HistoricParticipants)
            Dim FormsEnteredByUser As Telerik.Web.UI.RadMenuItem = New Telerik.Web.UI.RadMenuItem("POLST Forms Entered By User", "~/Apps/Reports/FormsEnteredByUser.aspx")
            FormsEnteredByUser.SkinID = "Web20"

            Item.Items.Add(FormsEnteredByUser)
            Dim FormsUpdatedByUser As Telerik.Web.UI.RadMenuItem = New Telerik.Web.UI.RadMenuItem("POLST Forms Updated By User", "~/Apps/Reports/FormsUpdatedByUser.aspx")
            FormsUpdatedByUser.SkinID = "Web20"

            Item.Items.Add(FormsUpdatedByUser)
            Dim RegistrantByStatus As Telerik.Web.UI.RadMenuItem = New Telerik.Web.UI.RadMenuItem("Registrants by Status", "~/Apps/Reports/RegistrantByStatus.aspx")
            RegistrantByStatus.SkinID = "Web20"

            Item.Items.Add(RegistrantByStatus)
            Dim ParticipantsUpdatedByUser As Telerik.Web.UI.RadMenuItem = New Telerik.Web.UI.RadMenuItem("Registrants Updated by User", "~/Apps/Reports/ParticipantsUpdatedByUser.aspx")
            ParticipantsUpdatedByUser.SkinID = "Web20"
            Item.Items.Add(ParticipantsUpdatedByUser)
            Dim FormsUploadedByUser As Telerik.Web.UI.RadMenuItem = New Telerik.Web.UI.RadMenuItem("Scanned Forms Uploaded By User", "~/Apps/Reports/FormsUploadedByUser.aspx")
            FormsUploadedByUser.SkinID = "Web20"

            Item.Items.Add(FormsUploadedByUser)
        End If
        ' Added after the role check, so every user gets this report, whatever their role.
        Dim SearchHistoryByUser As Telerik.Web.UI.RadMenuItem = New Telerik.Web.UI.RadMenuItem("Search History By User", "~/Apps/Reports/SearchHistoryByUser.aspx")

        SearchHistoryByUser.SkinID = "Web20"
        Item.Items.Add(SearchHistoryByUser)
        RadMenu1.Items.Add(Item)


        ' Checked on its own, so someone in both "Admin" and "User" roles gets the reduced
        ' registrant items plus all the admin items.
        If Web.HttpContext.Current.User.IsInRole("Admin") Then
            ' Like "Reports", "Manage Lists" has no URL of its own; it is added to the menu first,
            ' and its children are attached through the same reference afterwards.
            Item = New Telerik.Web.UI.RadMenuItem("Manage Lists")

            Item.GroupSettings.Flow = Telerik.Web.UI.ItemFlow.Vertical
            RadMenu1.Items.Add(Item)

            Dim HospiceList As Telerik.Web.UI.RadMenuItem = New Telerik.Web.UI.RadMenuItem("Call Form: Hospice", "~/Apps/Lists/Hospice.aspx")
            HospiceList.SkinID = "Web20"
            Item.Items.Add(HospiceList)

            Dim HospitalList As Telerik.Web.UI.RadMenuItem = New Telerik.Web.UI.RadMenuItem("Call Form: Hospitals", "~/Apps/Lists/Hospital.aspx")
            HospitalList.SkinID = "Web20"
            Item.Items.Add(HospitalList)

            Dim MedicUnitList As Telerik.Web.UI.RadMenuItem = New Telerik.Web.UI.RadMenuItem("Call Form: Medic Unit", "~/Apps/Lists/MedicUnit.aspx")
            MedicUnitList.SkinID = "Web20"
            Item.Items.Add(MedicUnitList)

            Dim NotFoundReasonList As Telerik.Web.UI.RadMenuItem = New Telerik.Web.UI.RadMenuItem("Call Form: Reason not found", "~/Apps/Lists/NotFoundReason.aspx")
            NotFoundReasonList.SkinID = "Web20"
            Item.Items.Add(NotFoundReasonList)

            Dim RequestReasonList As Telerik.Web.UI.RadMenuItem = New Telerik.Web.UI.RadMenuItem("Call Form: Reason for Request", "~/Apps/Lists/RequestReason.aspx")
            RequestReasonList.SkinID = "Web20"
            Item.Items.Add(RequestReasonList)

            Dim FacilityList As Telerik.Web.UI.RadMenuItem = New Telerik.Web.UI.RadMenuItem("Registrant: Facility of Residence", "~/Apps/Lists/Facility.aspx")
            FacilityList.SkinID = "Web20"
            Item.Items.Add(FacilityList)

            Dim CertList As Telerik.Web.UI.RadMenuItem = New Telerik.Web.UI.RadMenuItem("POLST Form: Signing Phys Cert", "~/Apps/Lists/Cert.aspx")
            CertList.SkinID = "Web20"
            Item.Items.Add(CertList)

            Dim HCPTitleList As Telerik.Web.UI.RadMenuItem = New Telerik.Web.UI.RadMenuItem("POLST Form: HCP Title", "~/Apps/Lists/HCPTitle.aspx")
            HCPTitleList.SkinID = "Web20"
            Item.Items.Add(HCPTitleList)

            Dim PCPList As Telerik.Web.UI.RadMenuItem = New Telerik.Web.UI.RadMenuItem("POLST Form: PCP Name", "~/Apps/Lists/PCP.aspx")
            PCPList.SkinID = "Web20"
            Item.Items.Add(PCPList)

            Dim ProposedSenderList As Telerik.Web.UI.RadMenuItem = New Telerik.Web.UI.RadMenuItem("POLST Form: Senders", "~/Apps/Lists/ProposedSender.aspx")
            ProposedSenderList.SkinID = "Web20"
            Item.Items.Add(ProposedSenderList)

            Dim SignatureRelationshipList As Telerik.Web.UI.RadMenuItem = New Telerik.Web.UI.RadMenuItem("POLST Form: Signature Relationship", "~/Apps/Lists/SignatureRelationship.aspx")
            SignatureRelationshipList.SkinID = "Web20"
            Item.Items.Add(SignatureRelationshipList)

            Dim VerifiedSignersList As Telerik.Web.UI.RadMenuItem = New Telerik.Web.UI.RadMenuItem("POLST Form: Verified Signers", "~/Apps/Lists/VerifiedSigners.aspx")
            VerifiedSignersList.SkinID = "Web20"
            Item.Items.Add(VerifiedSignersList)
            ' Item now points to the "Users" entry, whose top level goes to the user list and
            ' whose "New" child opens the user editor.
            Item = New Telerik.Web.UI.RadMenuItem("Users")

            If EnableMenu Then Item.NavigateUrl = "~/apps/Users/Users.aspx"
            Item.GroupSettings.Flow = Telerik.Web.UI.ItemFlow.Vertical

            Dim ManageUser As Telerik.Web.UI.RadMenuItem = New Telerik.Web.UI.RadMenuItem("New", "~/apps/Users/ManageUser.aspx")
            ManageUser.SkinID = "Web20"
            Item.Items.Add(ManageUser)
            RadMenu1.Items.Add(Item)


            Item = New Telerik.Web.UI.RadMenuItem("Mass Archive")
            If EnableMenu Then Item.NavigateUrl = "~/Apps/Archive/AutoArchive.aspx"
            Item.GroupSettings.Flow = Telerik.Web.UI.ItemFlow.Vertical
            RadMenu1.Items.Add(Item)
        End If
        ' The login panel is switched on or off together with the menu, so disabling navigation
        ' also blocks the login view.
        RadMenu1.Enabled = Enabled
        If Enabled = False Then
            pnlLoginView.Enabled = False
        Else
            pnlLoginView.Enabled = True
        End If

    End Sub
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        ' The menu is rebuilt on the first request, or when a postback changes EnableMenu. For
        ' example, if a page sets EnableMenu to False while RadMenu1.Enabled is still True, the
        ' values differ and the menu is rebuilt disabled. When they match on a postback, no
        ' rebuild happens.
        If Not IsPostBack OrElse (EnableMenu <> RadMenu1.Enabled) Then
            BuildAdminMenu(EnableMenu)
        End If
    End Sub
End Class
