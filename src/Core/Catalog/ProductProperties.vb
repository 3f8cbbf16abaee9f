Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Catalog

Namespace TorriTra.IXNOTRO.Core.CatalogServices

    ''' <summary>
    ''' Product properties (bvc_ProductProperty) and the choices of the multiple-choice ones
    ''' (bvc_ProductPropertyChoice). The values products hold are kept by Products.GetPropertyValue
    ''' and SetPropertyValue.
    ''' </summary>
    Public Class ProductProperties

        Friend Const Columns As String = "pp.ID, pp.PropertyName, pp.DisplayName, pp.DisplayOnSite, pp.TypeCode, COALESCE(pp.DefaultValue, '') AS DefaultValue, pp.CultureCode"

        ''' <summary>
        ''' Every property, by name. Columns: ID, PropertyName, DisplayName, DisplayOnSite (1/0),
        ''' TypeCode, DefaultValue, CultureCode. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function ListProductProperties() As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT " & Columns & " FROM bvc_ProductProperty pp ORDER BY pp.PropertyName, pp.ID"))
        End Function

        ''' <summary>
        ''' The property, or Nothing when there is no property with that ID.
        ''' </summary>
        Public Shared Function GetProperty(ByVal propertyID As Integer) As ProductProperty
            Dim r As DataRow = Db.GetRow("SELECT " & Columns & " FROM bvc_ProductProperty pp WHERE pp.ID = @p0", propertyID)
            If r Is Nothing Then Return Nothing
            Return FromRow(r)
        End Function

        Friend Shared Function FromRow(ByVal r As DataRow) As ProductProperty
            Dim p As New ProductProperty
            p.ID = CInt(r("ID"))
            p.PropertyName = r("PropertyName") & ""
            p.DisplayName = r("DisplayName") & ""
            p.DisplayOnSite = (CInt(r("DisplayOnSite")) = 1)
            p.TypeCode = CType(CInt(r("TypeCode")), ProductPropertyType)
            p.DefaultValue = r("DefaultValue") & ""
            p.CultureCode = r("CultureCode") & ""
            Return p
        End Function

        ''' <summary>
        ''' Creates a property of that type named "New Property", shown on the site, in en-US,
        ''' whose default value reads as its type expects (0 for a currency, today for a date).
        ''' Returns its ID, or 0 when it could not be created.
        ''' </summary>
        Public Shared Function CreateNewProductProperty(ByVal newType As ProductPropertyType) As Integer
            Dim defaultValue As String = ""
            Select Case newType
                Case ProductPropertyType.CurrencyBox
                    defaultValue = "0"
                Case ProductPropertyType.DateBox
                    defaultValue = String.Format(Globalization.CultureInfo.CreateSpecificCulture("en-US"), "{0:d}", System.DateTime.Today)
            End Select
            Try
                Return Db.Insert("INSERT INTO bvc_ProductProperty (PropertyName, DisplayName, DisplayOnSite, TypeCode, DefaultValue, CultureCode) VALUES (@p0, @p1, 1, @p2, @p3, @p4)", _
                    "New Property", "New Property", CInt(newType), defaultValue, "en-US")
            Catch ex As Exception
                EventLog.LogEvent(ex)
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Stores p as a new property and returns it as stored (with its ID), or Nothing when it
        ''' could not be stored.
        ''' </summary>
        Public Shared Function CreateNewProductProperty(ByVal p As ProductProperty) As ProductProperty
            If p Is Nothing Then Return Nothing
            Try
                p.ID = Db.Insert("INSERT INTO bvc_ProductProperty (PropertyName, DisplayName, DisplayOnSite, TypeCode, DefaultValue, CultureCode) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)", _
                    p.PropertyName & "", p.DisplayName & "", If(p.DisplayOnSite, 1, 0), CInt(p.TypeCode), p.DefaultValue & "", p.CultureCode & "")
            Catch ex As Exception
                EventLog.LogEvent(ex)
                Return Nothing
            End Try
            Return GetProperty(p.ID)
        End Function

        ''' <summary>
        ''' True when a property of that name (case ignored) exists.
        ''' </summary>
        Public Shared Function PropertyNameExists(ByVal requestedName As String) As Boolean
            Return CInt(Db.Scalar("SELECT COUNT(*) FROM bvc_ProductProperty WHERE LOWER(PropertyName) = LOWER(@p0)", (requestedName & "").Trim)) > 0
        End Function

        ''' <summary>
        ''' Saves the property's fields. False when no property has its ID.
        ''' </summary>
        Public Shared Function UpdateProperty(ByVal p As ProductProperty) As Boolean
            If p Is Nothing OrElse GetProperty(p.ID) Is Nothing Then Return False
            Db.Execute("UPDATE bvc_ProductProperty SET PropertyName = @p0, DisplayName = @p1, DisplayOnSite = @p2, TypeCode = @p3, DefaultValue = @p4, CultureCode = @p5 WHERE ID = @p6", _
                p.PropertyName & "", p.DisplayName & "", If(p.DisplayOnSite, 1, 0), CInt(p.TypeCode), p.DefaultValue & "", p.CultureCode & "", p.ID)
            Return True
        End Function

        ''' <summary>
        ''' Makes a copy of the property and its choices, named "Copy of " and its name; returns
        ''' the copy's ID, or 0 when there is no such property.
        ''' </summary>
        Public Shared Function CopyProductProperty(ByVal propertyID As Integer) As Integer
            Dim p As ProductProperty = GetProperty(propertyID)
            If p Is Nothing Then Return 0
            p.PropertyName = "Copy of " & p.PropertyName
            Dim copy As ProductProperty = CreateNewProductProperty(p)
            If copy Is Nothing Then Return 0
            Db.Execute("INSERT INTO bvc_ProductPropertyChoice (PropertyID, ChoiceName, SortOrder) SELECT @p0, ChoiceName, SortOrder FROM bvc_ProductPropertyChoice WHERE PropertyID = @p1 ORDER BY SortOrder, ID", copy.ID, propertyID)
            Return copy.ID
        End Function

        ''' <summary>
        ''' Deletes the property with its choices, takes it off every product type and deletes
        ''' the values products held for it. False when there was no such property.
        ''' </summary>
        Public Shared Function DeleteProperty(ByVal propertyID As Integer) As Boolean
            Db.Execute("DELETE FROM bvc_ProductPropertyValue WHERE PropertyID = @p0", propertyID)
            Db.Execute("DELETE FROM bvc_ProductTypeXProductProperty WHERE PropertyID = @p0", propertyID)
            Db.Execute("DELETE FROM bvc_ProductPropertyChoice WHERE PropertyID = @p0", propertyID)
            Return Db.Execute("DELETE FROM bvc_ProductProperty WHERE ID = @p0", propertyID) > 0
        End Function

        ''' <summary>
        ''' The choices of a multiple-choice property in their order. Columns: ID, PropertyID,
        ''' ChoiceName, SortOrder; a product's value of the property is the ID of its choice. The
        ''' table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetChoices(ByVal propertyID As Integer) As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT ID, PropertyID, ChoiceName, SortOrder FROM bvc_ProductPropertyChoice WHERE PropertyID = @p0 ORDER BY SortOrder, ID", propertyID))
        End Function

        ''' <summary>
        ''' DeleteProperty for p's ID.
        ''' </summary>
        Public Shared Function DeleteProperty(ByVal p As ProductProperty) As Boolean
            If p Is Nothing Then Return False
            Return DeleteProperty(p.ID)
        End Function

        ''' <summary>
        ''' GetChoices for p's ID.
        ''' </summary>
        Public Shared Function GetChoices(ByRef p As ProductProperty) As DataTable
            Return GetChoices(If(p Is Nothing, 0, p.ID))
        End Function

        ''' <summary>
        ''' Adds a choice of that name to the property, after its other choices. False when there
        ''' is no such property.
        ''' </summary>
        Public Shared Function AddChoice(ByVal propertyID As Integer, ByVal choiceName As String) As Boolean
            If GetProperty(propertyID) Is Nothing Then Return False
            Db.Execute("INSERT INTO bvc_ProductPropertyChoice (PropertyID, ChoiceName, SortOrder) SELECT @p0, @p1, COALESCE(MAX(SortOrder), 0) + 1 FROM bvc_ProductPropertyChoice WHERE PropertyID = @p0", propertyID, choiceName & "")
            Return True
        End Function

        ''' <summary>
        ''' AddChoice for p's ID.
        ''' </summary>
        Public Shared Function AddChoice(ByRef p As ProductProperty, ByVal choiceName As String) As Boolean
            If p Is Nothing Then Return False
            Return AddChoice(p.ID, choiceName)
        End Function

        ''' <summary>
        ''' Deletes the choice. False when there was no such choice.
        ''' </summary>
        Public Shared Function DeleteChoice(ByVal choiceID As Integer) As Boolean
            Return Db.Execute("DELETE FROM bvc_ProductPropertyChoice WHERE ID = @p0", choiceID) > 0
        End Function

        ''' <summary>
        ''' Moves the choice one place up among the property's choices. False when it is first
        ''' already or not the property's.
        ''' </summary>
        Public Shared Function MoveChoiceUp(ByVal propertyID As Integer, ByVal choiceID As Integer) As Boolean
            Return MoveChoice(propertyID, choiceID, -1)
        End Function

        ''' <summary>
        ''' Moves the choice one place down among the property's choices. False when it is last
        ''' already or not the property's.
        ''' </summary>
        Public Shared Function MoveChoiceDown(ByVal propertyID As Integer, ByVal choiceID As Integer) As Boolean
            Return MoveChoice(propertyID, choiceID, 1)
        End Function

        Private Shared Function MoveChoice(ByVal propertyID As Integer, ByVal choiceID As Integer, ByVal direction As Integer) As Boolean
            Dim dt As DataTable = Db.GetTable("SELECT ID FROM bvc_ProductPropertyChoice WHERE PropertyID = @p0 ORDER BY SortOrder, ID", propertyID)
            Return Categories.SwapInOrder(dt, choiceID, direction, "UPDATE bvc_ProductPropertyChoice SET SortOrder = @p0 WHERE ID = @p1")
        End Function

        ''' <summary>
        ''' The name staff see for a property type: Text, Currency, Date or Multiple Choice
        ''' ("Unknown" for other codes).
        ''' </summary>
        Public Shared Function TranslateProductPropertyTypeCodeToString(ByVal typeCode As ProductPropertyType) As String
            Select Case typeCode
                Case ProductPropertyType.MemoBox
                    Return "Text"
                Case ProductPropertyType.CurrencyBox
                    Return "Currency"
                Case ProductPropertyType.DateBox
                    Return "Date"
                Case ProductPropertyType.DropDown
                    Return "Multiple Choice"
                Case Else
                    Return "Unknown"
            End Select
        End Function

    End Class

End Namespace
