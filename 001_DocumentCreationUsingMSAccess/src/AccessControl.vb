' Models one control from an Access form as a plain record and derives from it the names and icon
' used when placing that control into a destination document. Caption and Bookmark are filled on
' first read, from Name and from DestApp.Current's bookmark normalization, and are then cached.
' ToString and FullName build bracketed, bang-separated paths through the subform chain in
' SubFormNames. IconName picks an icon key first from markers in Tag, then from the control type,
' then from the DAO data type.
Imports System.Collections.Generic

Friend Class AccessControl
    Private _caption As String = Nothing
    Private _bookmark As String = Nothing

    ''' <summary>
    ''' Numeric control type codes as held in ControlType; Type() maps a code back to its member
    ''' name and yields Nothing for a code not listed here.
    ''' </summary>
    Friend Enum AccessControlType As Integer
        Undefined = 0
        Label = 100
        CommandButton = 104
        TextBox = 109
        OptionButton = 105
        OptionGroup = 107
        CheckBox = 106
        ListBox = 110
        ComboBox = 111
        Subform = 112
        ToggleButton = 122
        Page = 124
        Attachment = 126
    End Enum

    ''' <summary>
    ''' These markers are matched case-insensitively as substrings of Tag in IconName and also serve
    ''' as keys of its icon map.
    ''' </summary>
    Friend Const Picture As String = "Picture"
    Friend Const PictureUrl As String = "PictureUrl"
    Friend Const PictureLocal As String = "PictureLocal"
    Friend Const DocumentFile As String = "File"
    Friend Const HTMLFile As String = "HTMLFile"
    Friend Const OleObject As String = "OleObject"
    Friend Const Hyperlink As String = "hyperlink"
    ''' <summary>
    ''' Labels, command buttons and pages are not in this list.
    ''' </summary>
    Friend Shared SuitableControls As New List(Of AccessControlType) From {AccessControlType.TextBox, AccessControlType.OptionButton, AccessControlType.OptionGroup, AccessControlType.CheckBox, AccessControlType.ListBox, AccessControlType.ComboBox, AccessControlType.Subform, AccessControlType.ToggleButton, AccessControlType.Attachment}

    Friend Property Name As String
    Friend Property IsDatasheet As Boolean
    ''' <summary>
    ''' Held as Integer, so it may carry a code outside AccessControlType; IconName's control-type
    ''' tests then fail and the data-type rules decide.
    ''' </summary>
    Friend Property ControlType As Integer
    Friend Property TabIndex As Integer
    Friend Property ColumnOrder As Integer
    Friend Property DataType As Integer
    Friend Property FieldAttributes As Integer
    Friend Property IsMultiSelect As Boolean
    Friend Property Tag As String = Nothing
    Friend Property Height As Integer
    Friend Property Width As Integer
    Friend Property Caption As String
        Get
            ' An empty caption falls back to Name, and the fallback is stored, so a later change
            ' to Name does not change an already-read caption.
            If String.IsNullOrEmpty(_caption) Then
                _caption = Name
            End If

            Return _caption
        End Get

        Set(value As String)
            _caption = value
        End Set
    End Property

    Friend Property Bookmark As String
        Get
            ' Computed once and cached, so Name and SubFormId must be set before the first read or
            ' the bookmark is built from stale values.
            If String.IsNullOrEmpty(_bookmark) Then
                _bookmark = BookmarkName()
            End If

            Return _bookmark
        End Get

        Set(value As String)
            _bookmark = value
        End Set
    End Property

    ''' <summary>
    ''' Child controls of a subform; IconName uses their count to tell a one-column list from a
    ''' table.
    ''' </summary>
    Friend Property Columns As List(Of AccessControl) = New List(Of AccessControl)()
    Friend Property SubFormNames As List(Of String) = Nothing
    Friend Property SubFormId As String = Nothing

    Friend Function Type() As String
        Return System.Enum.GetName(GetType(AccessControlType), ControlType)
    End Function

    Friend Function BookmarkName() As String
        Return DestApp.Current.BookmarkNormalizeName(Name, SubFormId)
    End Function

    ''' <summary>
    ''' Example: SubFormNames {"Orders","Lines"} and Name "Qty" give "[Orders]![Lines]![Qty]"; with
    ''' SubFormNames Nothing the result is the bare Name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim result As String = String.Empty

        If SubFormNames IsNot Nothing Then
            For Each s As String In SubFormNames
                result &= "[" & s & "]" & "!"
            Next

            result &= "[" & Name & "]"
        Else
            result = Name
        End If

        Return result
    End Function

    ''' <summary>
    ''' Differs from ToString only when SubFormNames is Nothing, where the name is still bracketed,
    ''' e.g. "[Qty]".
    ''' </summary>
    Friend Function FullName() As String
        Dim result As String
        If SubFormNames IsNot Nothing Then
            result = ToString()
        Else
            result = "[" & Name & "]"
        End If

        Return result
    End Function

    Friend Function IconName() As String
        ' The map is rebuilt on every call; Tag markers and the fixed keys share it.
        Dim controlTypeToIconName As New Dictionary(Of String, String) From {{"checkbox", "control-check-box"}, {"list", "control-bulleted-list"}, {"listExcel", "control-plain-list"}, {"date", "format-date"}, {"text", "format-text"}, {"general", "format-general"}, {Hyperlink, "control-hyperlink"}, {"number", "format-number"}, {"percentage", "format-percentage"}, {"currency", "format-currency-dollar"}, {Picture, "type-image-web"}, {PictureUrl, "type-image"}, {PictureLocal, "type-image-local"}, {DocumentFile, "document-text"}, {HTMLFile, "document-text"}, {OleObject, "document-spreadsheet-chart"}}

        Dim result As String = Nothing

        Dim checkboxTypes As New List(Of AccessControlType) From {AccessControlType.CheckBox, AccessControlType.ToggleButton, AccessControlType.OptionButton}

        Dim numberTypes As New List(Of Integer) From {AccessHelper.DaoDataType.dbByte, AccessHelper.DaoDataType.dbInteger, AccessHelper.DaoDataType.dbLong, AccessHelper.DaoDataType.dbSingle, AccessHelper.DaoDataType.dbDouble, AccessHelper.DaoDataType.dbBigInt, AccessHelper.DaoDataType.dbLong}

        If Not String.IsNullOrEmpty(Tag) Then
            ' Order matters because the first hit wins: Tag "PictureUrl" also contains "Picture",
            ' so PictureUrl and PictureLocal are tested before Picture.
            Dim tagContainsTypes As New List(Of String) From {HTMLFile, DocumentFile, PictureUrl, PictureLocal, Picture, OleObject, Hyperlink}
            For Each containedType In tagContainsTypes
                If Tag.IndexOf(containedType, StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                    result = controlTypeToIconName(containedType)
                    Exit For
                End If
            Next
        End If

        If String.IsNullOrEmpty(result) Then
            ' Casting an unlisted integer code does not fail; Contains simply returns False.
            If checkboxTypes.Contains(CType(ControlType, AccessControlType)) Then
                result = controlTypeToIconName("checkbox")
            ElseIf ControlType = AccessControlType.Attachment Then
                result = controlTypeToIconName(Picture)
            ElseIf (ControlType = AccessControlType.ListBox AndAlso IsMultiSelect) OrElse (ControlType = AccessControlType.Subform AndAlso Columns.Count = 1) Then
                If TypeOf DestApp.Current Is DestAppExcel Then
                    result = controlTypeToIconName("listExcel")
                Else
                    result = controlTypeToIconName("list")
                End If
            ElseIf ControlType = AccessControlType.OptionGroup Then
                ' These two results are literal names, not keys looked up in the map.
                result = "OptionGroup"
            ElseIf ControlType = AccessControlType.Subform AndAlso Columns.Count > 0 Then
                result = "Table"
            ElseIf DataType = AccessHelper.DaoDataType.dbDate Then
                result = controlTypeToIconName("date")
            ElseIf DataType = AccessHelper.DaoDataType.dbText Then
                result = controlTypeToIconName("text")
            ElseIf DataType = AccessHelper.DaoDataType.dbCurrency Then
                result = controlTypeToIconName("currency")
            ElseIf DataType = AccessHelper.DaoDataType.dbBoolean Then
                result = controlTypeToIconName("checkbox")
            ElseIf DataType = AccessHelper.DaoDataType.dbMemo Then
                ' A memo field is a hyperlink when the hyperlink attribute bit is set among its
                ' field attributes.
                If (FieldAttributes And AccessHelper.DaoFieldAttributeEnum.dbHyperlinkField) = AccessHelper.DaoFieldAttributeEnum.dbHyperlinkField Then
                    result = controlTypeToIconName(Hyperlink)
                Else
                    result = controlTypeToIconName("text")
                End If
            ElseIf numberTypes.Contains(DataType) Then
                result = controlTypeToIconName("number")
            Else
                ' Any other data type defaults to the text icon.
                result = controlTypeToIconName("text")
            End If
        End If

        Return result
    End Function

    Friend Function IsHyperLink() As Boolean
        ' True for a memo field with the hyperlink bit, or when Tag equals "hyperlink" ignoring
        ' case; unlike IconName this is an exact match, so Tag "hyperlink;x" sets the icon but not
        ' this flag.
        Return (((DataType = AccessHelper.DaoDataType.dbMemo) AndAlso ((FieldAttributes And AccessHelper.DaoFieldAttributeEnum.dbHyperlinkField) = AccessHelper.DaoFieldAttributeEnum.dbHyperlinkField)) OrElse Me.Tag IsNot Nothing AndAlso Me.Tag.ToLower = Hyperlink.ToLower)
    End Function
End Class
