' Edits a postal address in a web form: public properties read and write trimmed text boxes, while
' a country drop-down drives a region drop-down that is shown only when the chosen country has
' regions, with a free-text state box used otherwise. On the first load, or on the first call to
' LoadFromAddress, InitializeAddress binds the country list once, selects the site culture code
' and loads that code's regions. The _Initialized flag keeps that binding from repeating for the
' same control instance. LoadFromAddress copies an Address into the controls and GetAsAddress
' builds a new Address from them. Changing the country, by the user or through CountryCode,
' rebinds the regions so the state controls match the country.
Imports System.Web.UI.WebControls

Public Class AddressControlSmall
    Inherits System.Web.UI.UserControl

#Region " Web Form Designer Generated Code "

	'This call is required by the Web Form Designer.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub
    Protected WithEvents lstState As TorriTra.WebControls.SelectDropDownList
    Protected WithEvents CompanyField As System.Web.UI.WebControls.TextBox
    Protected WithEvents FirstNameField As System.Web.UI.WebControls.TextBox
    Protected WithEvents MiddleInitialField As System.Web.UI.WebControls.TextBox
    Protected WithEvents LastNameField As System.Web.UI.WebControls.TextBox
    Protected WithEvents Street1Field As System.Web.UI.WebControls.TextBox
    Protected WithEvents Street2Field As System.Web.UI.WebControls.TextBox
    Protected WithEvents CityField As System.Web.UI.WebControls.TextBox
    Protected WithEvents StateField As System.Web.UI.WebControls.TextBox
    Protected WithEvents PostalCodeField As System.Web.UI.WebControls.TextBox
    Protected WithEvents CountryField As TorriTra.WebControls.SelectDropDownList
    Protected WithEvents PhoneField As System.Web.UI.WebControls.TextBox
	
	'NOTE: The following placeholder declaration is required by the Web Form Designer.
	'Do not delete or move it.
	Private designerPlaceholderDeclaration As System.Object
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Reads the display text of the selected country item, so it needs a country to be selected.
    ''' </summary>
    Public ReadOnly Property CountyName() As String
        Get
            Return Me.CountryField.SelectedItem.Text
        End Get
    End Property

    Public Property CountryCode() As String
        Get
            Return Me.CountryField.SelectedValue
        End Get
        Set(ByVal Value As String)
            ' Regions are rebound from SelectedValue rather than Value, so the region list follows
            ' whichever item SelectByValue actually left selected.
            Me.CountryField.SelectByValue(Value)
            PopulateRegions(Me.CountryField.SelectedValue)

        End Set
    End Property

    Public Property FirstName() As String
        Get
            ' Text properties trim on both get and set, so surrounding spaces are neither stored
            ' nor returned; setting " Ann " shows and returns "Ann".
            Return Me.FirstNameField.Text.Trim
        End Get
        Set(ByVal Value As String)
            Me.FirstNameField.Text = Value.Trim
        End Set
    End Property

    Public Property MiddleInitial() As String
        Get
            Return Me.MiddleInitialField.Text.Trim
        End Get
        Set(ByVal Value As String)
            Me.MiddleInitialField.Text = Value.Trim
        End Set
    End Property

    Public Property LastName() As String
        Get
            Return Me.LastNameField.Text.Trim
        End Get
        Set(ByVal Value As String)
            Me.LastNameField.Text = Value.Trim
        End Set
    End Property

    Public Property CompanyName() As String
        Get
            Return Me.CompanyField.Text.Trim
        End Get
        Set(ByVal Value As String)
            Me.CompanyField.Text = Value.Trim
        End Set
    End Property

    Public Property StreetLine1() As String
        Get
            Return Me.Street1Field.Text.Trim
        End Get
        Set(ByVal Value As String)
            Me.Street1Field.Text = Value.Trim
        End Set
    End Property

    Public Property StreetLine2() As String
        Get
            Return Me.Street2Field.Text.Trim
        End Get
        Set(ByVal Value As String)
            Me.Street2Field.Text = Value.Trim
        End Set
    End Property

    Public Property City() As String
        Get
            Return Me.CityField.Text.Trim
        End Get
        Set(ByVal Value As String)
            Me.CityField.Text = Value.Trim
        End Set
    End Property

    Public Property StateName() As String
        Get
            ' A non-empty region list means the country has regions, so the selected region's text
            ' is returned; otherwise the typed text is. The setter writes only the text box, while
            ' the list has items the getter reads the list instead.
            If Me.lstState.Items.Count > 0 Then
                Return Me.lstState.SelectedItem.Text
            End If
            Return Me.StateField.Text.Trim
        End Get
        Set(ByVal Value As String)
            Me.StateField.Text = Value.Trim
        End Set
    End Property

    Public Property StateCode() As String
        Get
            ' Returns an empty string when the country has no regions, because then there is no
            ' list value to return.
            If Me.lstState.Items.Count > 0 Then
                Return Me.lstState.SelectedValue
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            Me.lstState.SelectByValue(Value)
        End Set
    End Property

    Public Property PostalCode() As String
        Get
            Return Me.PostalCodeField.Text.Trim
        End Get
        Set(ByVal Value As String)
            Me.PostalCodeField.Text = Value.Trim
        End Set
    End Property

    Public Property PhoneNumber() As String
        Get
            Return Me.PhoneField.Text.Trim
        End Get
        Set(ByVal Value As String)
            Me.PhoneField.Text = Value.Trim
        End Set
    End Property

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Binding runs only on the first request; on postbacks the bound lists and the user's
        ' choices come back from view state, and rebinding would reset them.
        If Me.Page.IsPostBack = False Then
            'This stuff only runs the first time the content is loaded
            Me.InitializeAddress()
        End If

    End Sub

#Region " Public Methods "

    Public Sub LoadFromAddress(ByRef a As TorriTra.IXNOTRO.Core.Contacts.Address)

        ' May run before Page_Load, so the country list is bound first to give the selections
        ' below items to match; it does nothing if binding has already happened.
        InitializeAddress()

        If Not a Is Nothing Then

            ' The country is set first, then its regions are loaded, then a region is chosen,
            ' because the region list holds only the chosen country's regions.
            Me.CountryField.SelectByValue(a.CountryCode)
            PopulateRegions(Me.CountryField.SelectedValue)

            If Me.lstState.Items.Count > 0 Then
                Me.lstState.SelectByValue(a.StateCode)
            End If

            ' The name is also written so the free-text box holds it when the country has no
            ' regions.
            Me.StateName = a.StateName

            Me.FirstName = a.FirstName
            Me.MiddleInitial = a.MiddleInitial
            Me.LastName = a.LastName
            Me.CompanyName = a.CompanyName
            Me.StreetLine1 = a.StreetLine1
            Me.StreetLine2 = a.StreetLine2
            Me.City = a.City
            Me.PostalCode = a.PostalCode
            Me.PhoneNumber = a.PhoneNumber

        End If

    End Sub

	Public Function GetAsAddress() As TorriTra.IXNOTRO.Core.Contacts.Address

		Dim A As New TorriTra.IXNOTRO.Core.Contacts.Address

		' With no countries bound, the address falls back to code 0 and the name Unknown.
		If Not CountryField.Items.Count = 0 Then
			A.CountryCode = CountryField.SelectedValue
			A.CountryName = CountryField.SelectedItem.ToString
		Else
			A.CountryCode = 0
			A.CountryName = "Unknown"
		End If
        ' With a region list, both name and value come from the selected region; otherwise the
        ' typed state name is used with code 0.
        If Not lstState.Items.Count = 0 Then
            A.StateName = Me.lstState.SelectedItem.Text
            A.StateCode = Me.lstState.SelectedItem.Value
        Else
            A.StateName = Me.StateField.Text.Trim
            A.StateCode = 0
        End If

        A.FirstName = Me.FirstName
        A.MiddleInitial = Me.MiddleInitial
        A.LastName = Me.LastName
        A.CompanyName = Me.CompanyName
        A.StreetLine1 = Me.StreetLine1
        A.StreetLine2 = Me.StreetLine2
        A.City = Me.City
        A.PostalCode = Me.PostalCode
        A.PhoneNumber = Me.PhoneNumber

        Return A

    End Function
#End Region

    ''' <summary>
    ''' Flag used to detect when initialized so only happens once
    ''' </summary>
    ''' <remarks></remarks>
    Private _Initialized As Boolean = False

    ''' <summary>
    ''' Perform first time initialization tasks. For example: Populate lists
    ''' If _Initialized true already, then just exits.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeAddress()

        ' This guard means Page_Load and LoadFromAddress together bind the lists at most once for
        ' the control.
        If _Initialized Then Exit Sub
        PopulateCountries()
        ' The site culture code doubles as the default country code, both to preselect the country
        ' and to load its regions.
        Me.CountryField.SelectByValue(TorriTra.IXNOTRO.Core.WebAppSettings.SiteCultureCode)
        PopulateRegions(TorriTra.IXNOTRO.Core.WebAppSettings.SiteCultureCode)
        _Initialized = True

    End Sub

    Private Sub PopulateCountries()

        Try
            ' Countries take their value from Code and their text from DisplayName; any failure is
            ' rethrown as an ArgumentException whose message is the original one with a prefix.
            Me.CountryField.DataSource = TorriTra.IXNOTRO.Core.ContentServices.Countries.GetAllCountries
            Me.CountryField.DataValueField = "Code"
            Me.CountryField.DataTextField = "DisplayName"
            Me.CountryField.DataBind()
        Catch ex As Exception
            Throw New ArgumentException("Error Loading Countries: " & ex.Message)
        End Try

    End Sub

    Private Sub PopulateRegions(ByVal CountryCode As String)

        ' Clearing first means a failure while fetching leaves the list empty rather than still
        ' showing the previous country's regions.
        Me.lstState.Items.Clear()

        Try
            Me.lstState.DataSource = TorriTra.IXNOTRO.Core.ContentServices.Countries.GetRegionsForCountry(CountryCode)
            ' Region text is the abbreviation and value the id, so StateName yields the
            ' abbreviation and StateCode the id.
            Me.lstState.DataTextField = "abbreviation"
            Me.lstState.DataValueField = "id"
            Me.lstState.DataBind()
            ' With zero regions the free-text state box is shown; otherwise the list replaces it,
            ' so exactly one of the two is visible after a successful bind.
            If Me.lstState.Items.Count < 1 Then
                Me.lstState.Visible = False
                Me.StateField.Visible = True
            Else
                Me.lstState.Visible = True
                Me.StateField.Visible = False
            End If
        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        End Try

    End Sub

    Private Sub lstCountry_SelectedIndexChanged(ByVal Sender As Object, ByVal E As EventArgs) Handles CountryField.SelectedIndexChanged

        ' Rebinding for the newly picked country discards any region chosen earlier.
        PopulateRegions(Me.CountryField.SelectedItem.Value)

    End Sub

End Class
