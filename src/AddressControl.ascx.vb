' Provides a reusable address entry form that exposes each input as a trimmed string property,
' fills itself from an Address object and builds a new Address back from the inputs. Country and
' region lists are bound by InitializeAddress, whose per-instance flag lets whichever of
' LoadFromAddress or Page_Load runs first do the binding only once. Every country change, whether
' from code or from the dropdown, repopulates the region list. The Show and Require flags are
' plain fields rather than view state, so they apply only to the request in which they are set.
' UpdateVisibleRows turns them into row visibility and validator state, and Validate runs only the
' required checks plus a phone length rule and a region rule.
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Contacts
Imports System.Web.UI.WebControls

Public Class AddressControl
	Inherits System.Web.UI.UserControl

#Region " Web Form Designer Generated Code "

	'This call is required by the Web Form Designer.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub
	Protected WithEvents btnCountry As System.Web.UI.WebControls.ImageButton
	Protected WithEvents CompanyField As System.Web.UI.WebControls.TextBox
	Protected WithEvents lstCountry As TorriTra.WebControls.SelectDropDownList
	''' <summary>
	''' lstState and stateField are alternatives: PopulateRegions shows the dropdown when the chosen
	''' country has regions and the free text box otherwise, and StateName, StateCode and
	''' GetAsAddress pick whichever one the dropdown's item count points to.
	''' </summary>
	Protected WithEvents lstState As TorriTra.WebControls.SelectDropDownList
	Protected WithEvents PhoneRow As System.Web.UI.HtmlControls.HtmlTableRow
	Protected WithEvents CompanyNameRow As System.Web.UI.HtmlControls.HtmlTableRow
	Protected WithEvents MiddleInitialRow As System.Web.UI.HtmlControls.HtmlTableRow
	Protected WithEvents valFirstName As System.Web.UI.WebControls.RequiredFieldValidator
	Protected WithEvents valLastName As System.Web.UI.WebControls.RequiredFieldValidator
	Protected WithEvents valAddress As System.Web.UI.WebControls.RequiredFieldValidator
	Protected WithEvents valCity As System.Web.UI.WebControls.RequiredFieldValidator
	Protected WithEvents valPostalCode As System.Web.UI.WebControls.RequiredFieldValidator
	Protected WithEvents firstNameField As System.Web.UI.WebControls.TextBox
	Protected WithEvents MiddleInitialField As System.Web.UI.WebControls.TextBox
	Protected WithEvents lastNameField As System.Web.UI.WebControls.TextBox
	Protected WithEvents address1Field As System.Web.UI.WebControls.TextBox
	Protected WithEvents address2Field As System.Web.UI.WebControls.TextBox
	Protected WithEvents cityField As System.Web.UI.WebControls.TextBox
	Protected WithEvents stateField As System.Web.UI.WebControls.TextBox
	Protected WithEvents postalCodeField As System.Web.UI.WebControls.TextBox
	Protected WithEvents PhoneNumberField As System.Web.UI.WebControls.TextBox
	Protected WithEvents FaxNumberField As System.Web.UI.WebControls.TextBox
	Protected WithEvents WebSiteURLField As System.Web.UI.WebControls.TextBox
	Protected WithEvents valPhone As System.Web.UI.WebControls.RequiredFieldValidator
	Protected WithEvents valFax As System.Web.UI.WebControls.RequiredFieldValidator
	Protected WithEvents FaxRow As System.Web.UI.HtmlControls.HtmlTableRow
	Protected WithEvents WebSiteURLRow As System.Web.UI.HtmlControls.HtmlTableRow
	Protected WithEvents valWebSite As System.Web.UI.WebControls.RequiredFieldValidator
	Protected WithEvents valCompany As System.Web.UI.WebControls.RequiredFieldValidator
	''' <summary>
	''' Region errors are reported through this label rather than a validator; Validate hides it
	''' first and shows it only when a region is required but the prompt row is still selected.
	''' </summary>
	Protected WithEvents lblStateError As System.Web.UI.WebControls.Label

	'NOTE: The following placeholder declaration is required by the Web Form Designer.
	'Do not delete or move it.
	Private designerPlaceholderDeclaration As System.Object

	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: This method call is required by the Web Form Designer
		'Do not modify it using the code editor.
		InitializeComponent()
	End Sub

#End Region

#Region " Display Properties "
	''' <summary>
	''' The Show flags are read by UpdateVisibleRows at the end of every Load, so a host must set
	''' them before the control's Load event for them to take effect on that request.
	''' </summary>
	Private _ShowMiddleInitial As Boolean = True
	Public Property ShowMiddleInitial() As Boolean
		Get
			Return _ShowMiddleInitial
		End Get
		Set(ByVal Value As Boolean)
			_ShowMiddleInitial = Value
		End Set
	End Property
	Private _ShowCompanyName As Boolean = True
	Public Property ShowCompanyName() As Boolean
		Get
			Return _ShowCompanyName
		End Get
		Set(ByVal Value As Boolean)
			_ShowCompanyName = Value
		End Set
	End Property
	Private _ShowPhoneNumber As Boolean = True
	Public Property ShowPhoneNumber() As Boolean
		Get
			Return _ShowPhoneNumber
		End Get
		Set(ByVal Value As Boolean)
			_ShowPhoneNumber = Value
		End Set
	End Property
	''' <summary>
	''' Fax and web site rows start hidden, while the other optional rows start shown.
	''' </summary>
	Private _ShowFaxNumber As Boolean = False
	Public Property ShowFaxNumber() As Boolean
		Get
			Return _ShowFaxNumber
		End Get
		Set(ByVal Value As Boolean)
			_ShowFaxNumber = Value
		End Set
	End Property
	Private _ShowWebSiteURL As Boolean = False
	Public Property ShowWebSiteURL() As Boolean
		Get
			Return _ShowWebSiteURL
		End Get
		Set(ByVal Value As Boolean)
			_ShowWebSiteURL = Value
		End Set
	End Property
#End Region

#Region " Validation Properties "
	''' <summary>
	''' The Require flags are read twice: UpdateVisibleRows enables the matching validators, and
	''' Validate decides which validators to run.
	''' </summary>
	Private _RequireFirstName As Boolean = True
	Public Property RequireFirstName() As Boolean
		Get
			Return _RequireFirstName
		End Get
		Set(ByVal Value As Boolean)
			_RequireFirstName = Value
		End Set
	End Property
	Private _RequireLastName As Boolean = True
	Public Property RequireLastName() As Boolean
		Get
			Return _RequireLastName
		End Get
		Set(ByVal Value As Boolean)
			_RequireLastName = Value
		End Set
	End Property
	Private _RequireCompany As Boolean = False
	Public Property RequireCompany() As Boolean
		Get
			Return _RequireCompany
		End Get
		Set(ByVal Value As Boolean)
			_RequireCompany = Value
		End Set
	End Property
	Private _RequirePhone As Boolean = False
	Public Property RequirePhone() As Boolean
		Get
			Return _RequirePhone
		End Get
		Set(ByVal Value As Boolean)
			_RequirePhone = Value
		End Set
	End Property
	Private _RequireFax As Boolean = False
	Public Property RequireFax() As Boolean
		Get
			Return _RequireFax
		End Get
		Set(ByVal Value As Boolean)
			_RequireFax = Value
		End Set
	End Property
	Private _RequireWebSiteURL As Boolean = False
	Public Property RequireWebSiteURL() As Boolean
		Get
			Return _RequireWebSiteURL
		End Get
		Set(ByVal Value As Boolean)
			_RequireWebSiteURL = Value
		End Set
	End Property
	Private _RequireAddress As Boolean = True
	Public Property RequireAddress() As Boolean
		Get
			Return _RequireAddress
		End Get
		Set(ByVal Value As Boolean)
			_RequireAddress = Value
		End Set
	End Property
	Private _RequireCity As Boolean = True
	Public Property RequireCity() As Boolean
		Get
			Return _RequireCity
		End Get
		Set(ByVal Value As Boolean)
			_RequireCity = Value
		End Set
	End Property
    Private _RequirePostalCode As Boolean = True
    Public Property RequirePostalCode() As Boolean
        Get
            Return _RequirePostalCode
        End Get
        Set(ByVal Value As Boolean)
            _RequirePostalCode = Value
        End Set
    End Property
    ''' <summary>
    ''' RequireRegion has no validator behind it; only Validate reads it, and it matters only when
    ''' the region dropdown holds real regions.
    ''' </summary>
    Private _RequireRegion As Boolean = True
    Public Property RequireRegion() As Boolean
        Get
            Return _RequireRegion
        End Get
        Set(ByVal Value As Boolean)
            _RequireRegion = Value
        End Set
    End Property
#End Region

#Region " Address Properties "
	''' <summary>
	''' Reads the text of the selected country, so it needs a bound country list with a selection or
	''' SelectedItem is Nothing.
	''' </summary>
	Public ReadOnly Property CountyName() As String
		Get
			Return lstCountry.SelectedItem.Text
		End Get
	End Property
	''' <summary>
	''' Setting the code also rebuilds the region list for whatever country ends up selected, which
	''' discards any earlier region selection.
	''' </summary>
	Public Property CountryCode() As String
		Get
			Return lstCountry.SelectedValue
		End Get
		Set(ByVal Value As String)
			lstCountry.SelectByValue(Value)
			PopulateRegions(lstCountry.SelectedValue)
		End Set
	End Property
	''' <summary>
	''' These field properties trim on both read and write; a Nothing value cannot be trimmed, so
	''' callers must pass an empty string instead.
	''' </summary>
	Public Property FirstName() As String
		Get
			Return firstNameField.Text.Trim
		End Get
		Set(ByVal Value As String)
			firstNameField.Text = Value.Trim
		End Set
	End Property
	Public Property MiddleInitial() As String
		Get
			Return MiddleInitialField.Text.Trim
		End Get
		Set(ByVal Value As String)
			MiddleInitialField.Text = Value.Trim
		End Set
	End Property
	Public Property LastName() As String
		Get
			Return lastNameField.Text.Trim
		End Get
		Set(ByVal Value As String)
			lastNameField.Text = Value.Trim
		End Set
	End Property
	Public Property CompanyName() As String
		Get
			Return CompanyField.Text.Trim
		End Get
		Set(ByVal Value As String)
			CompanyField.Text = Value.Trim
		End Set
	End Property
	Public Property StreetLine1() As String
		Get
			Return address1Field.Text.Trim
		End Get
		Set(ByVal Value As String)
			address1Field.Text = Value.Trim
		End Set
	End Property
	Public Property StreetLine2() As String
		Get
			Return address2Field.Text.Trim
		End Get
		Set(ByVal Value As String)
			address2Field.Text = Value.Trim
		End Set
	End Property
	Public Property City() As String
		Get
			Return cityField.Text.Trim
		End Get
		Set(ByVal Value As String)
			cityField.Text = Value.Trim
		End Set
	End Property
	''' <summary>
	''' Returns the dropdown text when the current country has regions, otherwise the free text; the
	''' setter only ever writes the text box.
	''' </summary>
	Public Property StateName() As String
		Get
			If lstState.Items.Count > 0 Then
				Return lstState.SelectedItem.Text
			Else
				Return stateField.Text.Trim
			End If
		End Get
		Set(ByVal Value As String)
			stateField.Text = Value.Trim
		End Set
	End Property
	''' <summary>
	''' Returns an empty string when the country has no regions, since the code then lives nowhere
	''' but the hidden dropdown.
	''' </summary>
	Public Property StateCode() As String
		Get
            If lstState.Items.Count > 0 Then
                Return lstState.SelectedValue
            Else
                Return ""
            End If
		End Get
		Set(ByVal Value As String)
			lstState.SelectByValue(Value)
		End Set
	End Property
	Public Property PostalCode() As String
		Get
			Return postalCodeField.Text.Trim
		End Get
		Set(ByVal Value As String)
			postalCodeField.Text = Value.Trim
		End Set
	End Property
	Public Property PhoneNumber() As String
		Get
			Return PhoneNumberField.Text.Trim
		End Get
		Set(ByVal Value As String)
			PhoneNumberField.Text = Value.Trim
		End Set
	End Property
	''' <summary>
	''' The setter stores the value untrimmed, but the getter trims, so reading back always yields
	''' the trimmed text.
	''' </summary>
	Public Property FaxNumber() As String
		Get
			Return FaxNumberField.Text.Trim
		End Get
		Set(ByVal Value As String)
			FaxNumberField.Text = Value
		End Set
	End Property
	Public Property WebSiteURL() As String
		Get
			Return WebSiteURLField.Text.Trim
		End Get
		Set(ByVal Value As String)
			WebSiteURLField.Text = Value
		End Set
	End Property
#End Region

	''' <summary>
	''' Base added to each input's tab index so several address controls on one page can be given
	''' separate ranges.
	''' </summary>
	Private _TabOrderOffSet As Integer = 100
	Public Property TabOrderOffSet() As Integer
		Get
			Return _TabOrderOffSet
		End Get
		Set(ByVal Value As Integer)
			_TabOrderOffSet = Value
		End Set
	End Property

	''' <summary>
	''' First-request setup binds lists, tags inputs and assigns icons and tab order; later
	''' postbacks keep these through view state and only re-apply row visibility.
	''' </summary>
	Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		If Not Page.IsPostBack Then
			'set image src for the country select button
			btnCountry.ImageUrl = ImageHelper.GetThemedButton("Select.gif")

			' If the host already called LoadFromAddress, the initialized flag makes this a no-op
			' so the loaded country and region are not reset to the site default.
			Call InitializeAddress()
			'Set Attributes for vCard Javascript
			firstNameField.Attributes.Add("VCARD_NAME", "vCard.FirstName")
			MiddleInitialField.Attributes.Add("VCARD_NAME", "vCard.MiddleName")
			lastNameField.Attributes.Add("VCARD_NAME", "vCard.LastName")
			CompanyField.Attributes.Add("VCARD_NAME", "vCard.Company")
			address1Field.Attributes.Add("VCARD_NAME", "vCard.Home.StreetAddress")
			cityField.Attributes.Add("VCARD_NAME", "vCard.Home.City")
			stateField.Attributes.Add("VCARD_NAME", "vCard.Home.State")
			WebSiteURLField.Attributes.Add("VCARD_NAME", "vCard.Homepage")
			PhoneNumberField.Attributes.Add("VCARD_NAME", "vCard.Home.Phone")
			FaxNumberField.Attributes.Add("VCARD_NAME", "vCard.Home.Fax")

			' hide any error states
			lblStateError.Visible = False

			' Hide the country select button if javascript is enabled
			If Request.Browser.JavaScript Then
				' The country select button is left visible only for browsers that report no
				' JavaScript support.
				btnCountry.Visible = False
			End If

			'set error icons
			valAddress.Text = ImageHelper.GetErrorIconTag
			valCity.Text = ImageHelper.GetErrorIconTag
			valCompany.Text = ImageHelper.GetErrorIconTag
			valFax.Text = ImageHelper.GetErrorIconTag
			valFirstName.Text = ImageHelper.GetErrorIconTag
			valLastName.Text = ImageHelper.GetErrorIconTag
			valPhone.Text = ImageHelper.GetErrorIconTag
			valPostalCode.Text = ImageHelper.GetErrorIconTag
			valWebSite.Text = ImageHelper.GetErrorIconTag
			lblStateError.Text = ImageHelper.GetErrorIconTag

			'''''''''''' set tab index ''''''''''''
			lstCountry.TabIndex = CShort(_TabOrderOffSet + 1)
			' With the default offset of 100 the inputs get 101 through 114 in form order,
			' starting with the country list; CShort throws an OverflowException if the offset
			' plus 14 exceeds 32767.
			firstNameField.TabIndex = CShort(_TabOrderOffSet + 2)
			MiddleInitialField.TabIndex = CShort(_TabOrderOffSet + 3)
			lastNameField.TabIndex = CShort(_TabOrderOffSet + 4)
			CompanyField.TabIndex = CShort(_TabOrderOffSet + 5)
			address1Field.TabIndex = CShort(_TabOrderOffSet + 6)
			address2Field.TabIndex = CShort(_TabOrderOffSet + 7)
			cityField.TabIndex = CShort(_TabOrderOffSet + 8)
			lstState.TabIndex = CShort(_TabOrderOffSet + 9)
			stateField.TabIndex = CShort(_TabOrderOffSet + 10)
			postalCodeField.TabIndex = CShort(_TabOrderOffSet + 11)
			PhoneNumberField.TabIndex = CShort(_TabOrderOffSet + 12)
			FaxNumberField.TabIndex = CShort(_TabOrderOffSet + 13)
			WebSiteURLField.TabIndex = CShort(_TabOrderOffSet + 14)
		End If
		' Runs on every request because the Show and Require flags are not persisted between
		' requests.
		UpdateVisibleRows()
	End Sub

	''' <summary>
	''' Runs each required validator on the server and combines the results, checking every rule
	''' rather than stopping at the first failure so that all error icons appear together.
	''' </summary>
	Function Validate() As Boolean
		Dim IsValid As Boolean = True
		lblStateError.Visible = False
		'''''''''''''''''''''''''''''''''''''''''''''''''
		' address 
		If _RequireAddress Then
			valAddress.Validate()
			If Not valAddress.IsValid Then
				IsValid = False
			End If
		End If

		' First Name 
		If _RequireFirstName Then
			valFirstName.Validate()
			If Not valFirstName.IsValid Then
				IsValid = False
			End If
		End If

		' Last Name 
		If _RequireLastName Then
			valLastName.Validate()
			If Not valLastName.IsValid Then
				IsValid = False
			End If
		End If

		' City 
		If _RequireCity Then
			valCity.Validate()
			If Not valCity.IsValid Then
				IsValid = False
			End If
		End If

		' PostalCode 
		If _RequirePostalCode Then
			valPostalCode.Validate()
			If Not valPostalCode.IsValid Then
				IsValid = False
			End If
		End If

		' Company 
		If _RequireCompany Then
			valCompany.Validate()
			If Not valCompany.IsValid Then
				IsValid = False
			End If
		End If

		'''''''''''''''''''''''''''''''''''''''''''''''''
		' Phone 
		If _RequirePhone Then
			valPhone.Validate()
			If Not valPhone.IsValid Then
				IsValid = False
			End If
			' Even a non-empty phone fails if it is shorter than 7 characters after trimming, e.g.
			' "555-12" (6 characters); the ShowPhoneNumber guard keeps a hidden phone row from
			' failing this check.
			If _ShowPhoneNumber AndAlso PhoneNumberField.Text.Trim.Length < 7 Then
				IsValid = False
				valPhone.IsValid = False
			End If
		End If

		''''''''''''''''''''''''''''''''''''''''''''''
		' FAx 
		If _RequireFax Then
			valFax.Validate()
			If Not valFax.IsValid Then
				IsValid = False
			End If
		End If

		''''''''''''''''''''''''''''''''''''''''''''''
		' WebSiteURL
		If _RequireWebSiteURL Then
			valWebSite.Validate()
			If Not valWebSite.IsValid Then
				IsValid = False
			End If
		End If

        ' Region
        If _RequireRegion AndAlso lstState.Items.Count > 1 AndAlso lstState.SelectedIndex = 0 Then
            ' A count above 1 means the list holds the inserted prompt plus at least one region,
            ' and index 0 is that prompt, so a US address left on "- Select A State -" fails here.
            lblStateError.Visible = True
            IsValid = False
        End If

		Return IsValid
	End Function

	''' <summary>
	''' Calls InitializeAddress first so the lists are bound; for Nothing the form keeps its
	''' defaults, with the site culture country and its regions.
	''' </summary>
	Sub LoadFromAddress(ByRef a As TorriTra.IXNOTRO.Core.Contacts.Address)
		InitializeAddress()
		If a Is Nothing Then Exit Sub
		lstCountry.SelectByValue(a.CountryCode)
		' Regions are loaded for the country actually selected, not for a.CountryCode, so an
		' unknown code still yields a region list consistent with the dropdown.
		PopulateRegions(lstCountry.SelectedValue)
		' The region code is applied only after the list is rebuilt, because PopulateRegions
		' clears any earlier selection.
		If lstState.Items.Count > 0 Then lstState.SelectByValue(a.StateCode)
		' The name always goes to the text box, which is the field that is visible when the
		' country has no regions.
		StateName = a.StateName
		FirstName = a.FirstName
		MiddleInitial = a.MiddleInitial
		LastName = a.LastName
		CompanyName = a.CompanyName
		StreetLine1 = a.StreetLine1
		StreetLine2 = a.StreetLine2
		City = a.City

		PostalCode = a.PostalCode
		PhoneNumber = a.PhoneNumber
		FaxNumber = a.FaxNumber
		WebSiteURL = a.WebSiteURL
	End Sub
	''' <summary>
	''' Builds a new Address from the current inputs; it does not validate, so run Validate first if
	''' the region prompt must be rejected.
	''' </summary>
	Function GetAsAddress() As TorriTra.IXNOTRO.Core.Contacts.Address
		Dim a As New TorriTra.IXNOTRO.Core.Contacts.Address()
		If lstCountry.Items.Count > 0 Then
			a.CountryCode = lstCountry.SelectedValue
			a.CountryName = lstCountry.SelectedItem.ToString
		Else
			a.CountryCode = 0
			a.CountryName = "Unknown"
		End If
		' With regions present the name and code come from the dropdown, so an unvalidated form
		' can return the prompt text with code 0; without regions the free text is used.
		If lstState.Items.Count > 0 Then
			a.StateName = lstState.SelectedItem.Text
			a.StateCode = lstState.SelectedItem.Value
		Else
			a.StateName = stateField.Text.Trim
			a.StateCode = 0
		End If
		a.FirstName = FirstName
		a.MiddleInitial = MiddleInitial
		a.LastName = LastName
		a.CompanyName = CompanyName
		a.StreetLine1 = StreetLine1
		a.StreetLine2 = StreetLine2
		a.City = City

		a.PostalCode = PostalCode
		a.PhoneNumber = PhoneNumber
		a.FaxNumber = FaxNumber
		a.WebSiteURL = WebSiteURL
		Return a
	End Function

	''' <summary>
	''' Validators for hidden rows are disabled regardless of their Require flag, so a hidden
	''' required field can never block the form.
	''' </summary>
	Private Sub UpdateVisibleRows()
		valFirstName.Enabled = _RequireFirstName
		valLastName.Enabled = _RequireLastName
		valAddress.Enabled = _RequireAddress
		valCity.Enabled = _RequireCity
		valPostalCode.Enabled = _RequirePostalCode

		' The middle initial row has no validator, so only its visibility changes.
		If _ShowMiddleInitial Then
			MiddleInitialRow.Visible = True
		Else
			MiddleInitialRow.Visible = False
		End If

		If _ShowCompanyName Then
			CompanyNameRow.Visible = True
			valCompany.Enabled = _RequireCompany
		Else
			valCompany.Enabled = False
			CompanyNameRow.Visible = False
		End If

		If _ShowPhoneNumber Then
			PhoneRow.Visible = True
			valPhone.Enabled = _RequirePhone
		Else
			valPhone.Enabled = False
			PhoneRow.Visible = False
		End If

		If _ShowFaxNumber Then
			FaxRow.Visible = True
			valFax.Enabled = _RequireFax
		Else
			valFax.Enabled = False
			FaxRow.Visible = False
		End If

		If _ShowWebSiteURL Then
			WebSiteURLRow.Visible = True
			valWebSite.Enabled = _RequireWebSiteURL
		Else
			valWebSite.Enabled = False
			WebSiteURLRow.Visible = False
		End If
	End Sub

	''' <summary>
	''' Per-instance flag making InitializeAddress bind at most once per request.
	''' </summary>
	Private _Initialized As Boolean = False
	''' <summary>
	''' Binds the countries and the default country's regions, then sets the flag; both Page_Load
	''' and LoadFromAddress call it, and the flag means only the first call does the work.
	''' </summary>
	Private Sub InitializeAddress()
		If _Initialized Then
			Exit Sub
		End If
		PopulateCountries()
		' The default country is the site culture, and regions are loaded for whatever
		' SelectByValue actually selected.
		lstCountry.SelectByValue(WebAppSettings.SiteCultureCode)
		PopulateRegions(lstCountry.SelectedValue)
		_Initialized = True
	End Sub

	''' <summary>
	''' Binds the full country list, using Code as the item value and DisplayName as the shown text.
	''' </summary>
	Private Sub PopulateCountries()
		Try
			lstCountry.DataSource = TorriTra.IXNOTRO.Core.ContentServices.Countries.GetAllCountries()
			lstCountry.DataValueField = "Code"
			lstCountry.DataTextField = "DisplayName"
			lstCountry.DataBind()

        Catch ex As Exception
            ' Any failure is rethrown as an ArgumentException carrying only the original message,
            ' so the inner exception and its stack are not kept.
            Throw New ArgumentException("Error Loading Countries: " & ex.Message)
        End Try
	End Sub

    ''' <summary>
    ''' Rebuilds the region dropdown for a country code and switches between the dropdown and the
    ''' free text box depending on whether that country has any regions.
    ''' </summary>
    Private Sub PopulateRegions(ByVal CountryCode As String)
        ' Clearing first keeps regions of the previous country from remaining if binding fails or
        ' returns nothing.
        lstState.Items.Clear()
        Try

            lstState.DataSource = TorriTra.IXNOTRO.Core.ContentServices.Countries.GetRegionsForCountry(CountryCode)
            lstState.DataTextField = "name"
            lstState.DataValueField = "id"
            lstState.DataBind()
            ' With no regions the dropdown is hidden and stays empty, which is what StateName,
            ' StateCode, GetAsAddress and Validate test for through the item count.
            If lstState.Items.Count < 1 Then
                lstState.Visible = False
                stateField.Visible = True
            Else
                lstState.Visible = True
                stateField.Visible = False
                ' The prompt inserted at index 0 has value 0, which Validate relies on by
                ' rejecting SelectedIndex 0; only the "en-US" code gets the "State" wording.
                If CountryCode = "en-US" Then
                    lstState.Items.Insert(0, New ListItem("- Select A State -", 0))
                Else
                    lstState.Items.Insert(0, New ListItem("- Select A Region -", 0))
                End If
            End If


        Catch ex As Exception
            ' Rewraps failures as ArgumentException with the original message and no inner
            ' exception.
            Throw New ArgumentException(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' When the dropdown's selection changes on postback, regions are rebuilt for the newly chosen
    ''' country, which returns the region list to its prompt.
    ''' </summary>
    Private Sub lstCountry_SelectedIndexChanged(ByVal Sender As Object, ByVal E As EventArgs) Handles lstCountry.SelectedIndexChanged
        PopulateRegions(lstCountry.SelectedItem.Value)
    End Sub

End Class
