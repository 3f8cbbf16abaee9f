Namespace TorriTra.IXNOTRO.Core.Catalog

    ''' <summary>
    ''' How a product choice is shown and used. The numbers are the codes the shared-choice admin
    ''' page lists (1 text input, 2 drop down list, 8 radio button list, 9 HTML area, 21 to 23 the
    ''' accessory lists); the pages name several codes more than one way, and each name of one
    ''' code has its value.
    ''' </summary>
    Public Enum ProductChoiceType
        ''' <summary>A text box the shopper fills in; Html "REQUIRED" makes it required.</summary>
        TextArea = 1
        TextBox = 1
        FreeForm = 1
        ''' <summary>A drop down list of the items.</summary>
        DropDownList = 2
        SelectList = 2
        OptionsList = 2
        CheckBox = 3
        CheckBoxes = 4
        MultiSelectList = 5
        ''' <summary>A radio button list of the items.</summary>
        RadioButtonList = 8
        RadioButtons = 8
        ''' <summary>Text (the choice's Html) shown with the product.</summary>
        HTMLArea = 9
        Html = 9
        LabelText = 9
        ''' <summary>Accessory lists: each item's DisplayValue is the ID of a product added to the
        ''' cart beside this one, its PriceAdjustment the quantity.</summary>
        AccessoryCheck = 21
        CheckList2 = 21
        AccessoryRadio = 22
        RadioButtonList2 = 22
        AccessoryDrop = 23
        ComboBox2 = 23
        ''' <summary>Table choices, whose items hold a quantity in PriceAdjustment.</summary>
        AccessoryTables = 24
        OptionBasedAccessoryTable = 25
        OptionBasedSKUTable = 26
    End Enum

    ''' <summary>
    ''' A choice the shopper makes about a product (size, colour, engraving text...), stored in
    ''' bvc_ProductChoice. A shared choice is kept in the shared list and may be added to many
    ''' products; any other choice belongs to the one product it was added to.
    ''' </summary>
    Public Class ProductChoice
        Public Property ID As Integer
        Public Property IsShared As Boolean
        ''' <summary>The name staff know the choice by.</summary>
        Public Property PropertyName As String = ""
        ''' <summary>The label shoppers see.</summary>
        Public Property DisplayName As String = ""
        Public Property TypeCode As ProductChoiceType = ProductChoiceType.TextArea
        Public Property TextRows As Integer = 1
        ''' <summary>Width of a text input; column count of the radio and check lists.</summary>
        Public Property TextColumns As Integer = 20
        Public Property TextWrap As Boolean = True
        Public Property Html As String = ""
        ''' <summary>The choice's items, in their order.</summary>
        Public Property Items As ProductChoiceItem() = New ProductChoiceItem() {}
    End Class

    ''' <summary>
    ''' One item of a product choice (bvc_ProductChoiceItem), with what picking it adds to the
    ''' product's price, cost, weight and shipping cost.
    ''' </summary>
    Public Class ProductChoiceItem
        Public Property ID As Integer
        Public Property ChoiceID As Integer
        Public Property DisplayText As String = ""
        Public Property DisplayValue As String = ""
        Public Property PriceAdjustment As Decimal
        Public Property CostAdjustment As Decimal
        Public Property WeightAdjustment As Decimal
        Public Property ShippingCostAdjustment As Decimal
        Public Property ImageURL As String = ""
        ''' <summary>Picked when the choice is first shown.</summary>
        Public Property Selected As Boolean
        ''' <summary>A blank entry ("- pick one -") that adds nothing and makes no variant.</summary>
        Public Property NullItem As Boolean
        Public Property SortOrder As Integer
    End Class

End Namespace
