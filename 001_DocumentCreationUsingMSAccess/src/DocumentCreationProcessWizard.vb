' Declares the fields of a Windows Forms window: the controls it shows, grouped into panels, tab
' pages and list boxes, plus the private state its methods share, such as a list of panels, a file
' watcher, template file paths and format patterns. The controls are declared WithEvents, so
' methods can subscribe to their events through Handles clauses. The string constants are
' composite format patterns whose numbered placeholders are filled in before use. The Imports
' alias lets the class refer to the ExceptionManager.WinForms namespace as EX.
Imports EX = ExceptionManager.WinForms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DocumentCreationProcessWizard
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend gives access to any code in the same assembly; WithEvents lets handler methods attach
    ''' to each control's events by a Handles clause, and assigning a new control to the field moves
    ''' those handlers onto the new object.
    ''' </summary>
    Friend WithEvents PanelSource As Panel
    Friend WithEvents ButtonNext As Button
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents PanelCode As Panel
    Friend WithEvents ButtonPrevious As Button
    Friend WithEvents LabelSource As Label
    Friend WithEvents ListBoxObjects As ListBox
    Friend WithEvents TabControlAccess As TabControl
    Friend WithEvents TabPageForm As TabPage
    Friend WithEvents TabPageTable As TabPage
    Friend WithEvents TabPageQuery As TabPage
    Friend WithEvents LabelInfoCode As Label
    Friend WithEvents CheckBoxOpenVBE As CheckBox
    Friend WithEvents CheckBoxIteration As CheckBox
    Friend WithEvents LabelInfoTemplate As Label
    Friend WithEvents ButtonEditTemplate As Button
    Friend WithEvents ComboBoxBasedOn As ComboBox
    Friend WithEvents ButtonSelectTemplate As Button
    Friend WithEvents LabelTemplateBasedOn As Label
    Friend WithEvents ButtonPreview As Button
    Friend WithEvents LabelInfo As Label
    Friend WithEvents PanelTemplate As Panel
    Friend WithEvents LabelDivider As Label
    Friend WithEvents CheckBoxUseDatasheet As CheckBox
    Friend WithEvents PanelSingleOrMultiple As Panel
    Friend WithEvents CheckBoxSingle As CheckBox
    Friend WithEvents LabelInfoPageSingleOrMultiple As Label
    Friend WithEvents PanelSingleRecord As Panel
    Friend WithEvents LabelFriendlyNameSingleRecord As Label
    Friend WithEvents LabelProcedureNameSingleRecord As Label
    Friend WithEvents TextBoxFriendlyNameSingleRecord As TextBox
    Friend WithEvents TextBoxProcedureNameSingleRecord As TextBox
    Friend WithEvents LabelInfoPageSingle As Label
    Friend WithEvents CheckBoxAll As CheckBox
    Friend WithEvents PanelAllRecords As Panel
    Friend WithEvents LabelFriendlyNameAllRecords As Label
    Friend WithEvents LabelProcedureNameAllRecords As Label
    Friend WithEvents TextBoxFriendlyNameAllRecords As TextBox
    Friend WithEvents TextBoxProcedureNameAllRecords As TextBox
    Friend WithEvents LabelInfoPageAllRecords As Label
    Friend WithEvents PanelSelectedRecords As Panel
    Friend WithEvents LabelFriendlyNameSelectedRecords As Label
    Friend WithEvents LabelProcedureNameSelectedRecords As Label
    Friend WithEvents TextboxFriendlyNameSelectedRecords As TextBox
    Friend WithEvents TextBoxProcedureNameSelectedRecords As TextBox
    Friend WithEvents LabelInfoPageSelectedRecords As Label
    Friend WithEvents CheckBoxStartFromButton As CheckBox
    Friend WithEvents LabelDividerTop As Label
    Friend WithEvents PanelSaveAsChoice As Panel
    Friend WithEvents CheckBoxCloseDocuments As CheckBox
    Friend WithEvents CheckBoxSpecifyFile As CheckBox
    Friend WithEvents CheckBoxSpecifyFolder As CheckBox
    Friend WithEvents CheckBoxOverwriteExisting As CheckBox
    Friend WithEvents CheckBoxUseSaveAsDialog As CheckBox
    Friend WithEvents CheckBoxSaveDocuments As CheckBox
    Friend WithEvents LabelInfoPageSaveAsChoice As Label
    Friend WithEvents PanelSaveAsNoAutomaticOverwriting As Panel
    Friend WithEvents LabelInfoPageSaveAsNoAutomaticOverwriting As Label
    Friend WithEvents PanelMailSubject As Panel
    Friend WithEvents LabelInfoSubject As Label
    Friend WithEvents LabelBCC As Label
    Friend WithEvents TextBoxBCC As TextBox
    Friend WithEvents ButtonSubjectInsert As Button
    Friend WithEvents ListBoxSubjectData As ListBox
    Friend WithEvents LabelSubjectData As Label
    Friend WithEvents TextBoxSubject As TextBox
    Friend WithEvents LabelSubjectCode As Label
    Friend WithEvents PanelMailAttachments As Panel
    Friend WithEvents ButtonRemoveAttachment As Button
    Friend WithEvents ButtonAddDocumentToAttachment As Button
    Friend WithEvents ListBoxAttachments As ListBox
    Friend WithEvents ButtonAddFileToAttachments As Button
    Friend WithEvents ListBoxProcedures As ListBox
    Friend WithEvents LabelProcedures As Label
    Friend WithEvents LabelAttachments As Label
    Friend WithEvents LabelInfoAttachments As Label
    Friend WithEvents PanelMailOptions As Panel
    Friend WithEvents LabelInfoMailOptions As Label
    Friend WithEvents ButtonBCC As Button
    Friend WithEvents ButtonCC As Button
    Friend WithEvents ButtonTo As Button
    Friend WithEvents TabControlRecipientsSource As TabControl
    Friend WithEvents TabPageSource As TabPage
    Friend WithEvents ListBoxRecipientsSource As ListBox
    Friend WithEvents TabPageContacts As TabPage
    Friend WithEvents ListBoxContacts As ListBox
    Friend WithEvents LabelPleaseWait As Label

    Private _TextBoxCodeSpecifyFolderOldText As String
    Private _TextBoxCodeSpecifyFilenameOldText As String
    Private _TextBoxSubjectOldText As String

    Private Const TempModuleName As String = "Temp4TOPS"
    ''' <summary>
    ''' One placeholder sits in front of the fixed name, so with X\ as the argument the result is
    ''' X\templates.txt; the pattern adds no separator, so any separator has to come from the
    ''' argument.
    ''' </summary>
    Private Const LastUsedTemplatesFile As String = "{0}templates.txt"
    ''' <summary>
    ''' Doubled quotes in a Visual Basic literal yield one quote character, so filled with rs, First
    ''' and Name the pattern reads ReplaceIllegalCharacters(rs(!FirstName), "_"), with placeholders
    ''' one and two joined into a single field name after the bang.
    ''' </summary>
    Private Const AddPathPattern As String = "ReplaceIllegalCharacters({0}(!{1}{2}), ""_"")"
    ''' <summary>
    ''' Same shape as AddPathPattern without the wrapping call: filled with rs, First and Name it
    ''' gives rs(!FirstName).
    ''' </summary>
    Private Const InsertDataPattern As String = "{0}(!{1}{2})"

    Private _destApp As DestApp
    Private _lastUsedTemplatesFile As String
    Private _lastFolderUsedForAttachment As String
    ''' <summary>
    ''' A List keeps insertion order, so each panel's index gives its position in the sequence.
    ''' </summary>
    Private _wizardPages As List(Of Panel)

    ''' <summary>
    ''' Declared without WithEvents, so its events reach handlers only through AddHandler.
    ''' </summary>
    Private _tempFileWatcher As IO.FileSystemWatcher
    Private _tempFile As String
    Private _templateFile As String
    Private _defaultTemplateFile As String
    Private _filterIndex As Integer
    ''' <summary>
    ''' Typed as Object, so any member access on it is late-bound, resolved at run time and allowed
    ''' only when Option Strict is Off.
    ''' </summary>
    Private _procedures As Object
    ''' <summary>
    ''' Kept as its own integer beside the Object-typed field, whose declared type offers no Count
    ''' member at compile time.
    ''' </summary>
    Private _proceduresCount As Integer

    ''' <summary>
    ''' A Friend field rather than a property: any code in the assembly can read or set it directly,
    ''' and nothing is notified when it changes.
    ''' </summary>
    Friend ShowVBE As Boolean
End Class
