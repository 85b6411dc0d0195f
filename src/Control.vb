Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Control Class of Language object.
''' </summary>
''' <remarks>Here you can store the text, size, tooltip and help settings of one control and its nested controls.</remarks>
<Serializable(), XmlRoot("control"), Description("Control Class of Language object."), DisplayName("Control")> _
Public Class Control
    Implements ICloneable

    ''' <summary>
    ''' Written by name in the type attribute, as type="CT_ComboBox" in the test sample; an entry
    ''' with no type attribute keeps the CT_Control default.
    ''' </summary>
    Public Enum CONTROL_TYPES
        CT_Control
        CT_ComboBox
    End Enum

    ''' <summary>
    ''' The tests find entries by this name after trimming and ignoring case, so " testform " in a
    ''' file still matches a form named TestForm.
    ''' </summary>
    Private _Name As String = ""
    Private _Type As CONTROL_TYPES = CONTROL_TYPES.CT_Control
    Private _Text As String = ""
    Private _Rtf As String = ""
    Private _ToolTip As String = ""
    ''' <summary>
    ''' The tests expect an entry with autosize true to leave the control's designer location and
    ''' size alone: Label1 stays at (1, 2) although its entry says (5, 6).
    ''' </summary>
    Private _AutoSize As Boolean = False
    ''' <summary>
    ''' Stays Size.Empty when the file has no size element; the tests expect that to keep the
    ''' designer size while a given location is still applied.
    ''' </summary>
    Private _Size As Size = Size.Empty
    Private _Location As Point = Point.Empty
    Private _UseHelpProvider As Boolean = False
    Private _HelpKeyword As String = ""
    ''' <summary>
    ''' Written as the enum member name, as helpnavigator="Index" in the test sample; Topic applies
    ''' when the attribute is absent.
    ''' </summary>
    Private _HelpNavigator As HelpNavigator = HelpNavigator.Topic
    Private _HelpString As String = ""
    Private _ShowHelp As Boolean = False
    ''' <summary>
    ''' Starts as an empty list, so nested entries can be added to a new entry at once; Clone relies
    ''' on this when it fills its copy.
    ''' </summary>
    Private _Controls As New List(Of Control)()

    <XmlAttribute("name")> _
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    <XmlAttribute("type")> _
    Public Property Type() As CONTROL_TYPES
        Get
            Return _Type
        End Get
        Set(ByVal value As CONTROL_TYPES)
            _Type = value
        End Set
    End Property

    <XmlElement("text")> _
    Public Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            _Text = value
        End Set
    End Property

    ''' <summary>
    ''' Rich text of a RichTextBox, or the LF-separated items of a ComboBox.
    ''' </summary>
    <XmlElement("rtf")> _
    Public Property Rtf() As String
        Get
            Return _Rtf
        End Get
        Set(ByVal value As String)
            _Rtf = value
        End Set
    End Property

    <XmlElement("tooltip")> _
    Public Property ToolTip() As String
        Get
            Return _ToolTip
        End Get
        Set(ByVal value As String)
            _ToolTip = value
        End Set
    End Property

    <XmlAttribute("autosize")> _
    Public Property AutoSize() As Boolean
        Get
            Return _AutoSize
        End Get
        Set(ByVal value As Boolean)
            _AutoSize = value
        End Set
    End Property

    ''' <summary>
    ''' As an element, the structure is written with Width and Height children, and a Point with X
    ''' and Y children, as in the test sample's size and location.
    ''' </summary>
    <XmlElement("size")> _
    Public Property Size() As Size
        Get
            Return _Size
        End Get
        Set(ByVal value As Size)
            _Size = value
        End Set
    End Property

    <XmlElement("location")> _
    Public Property Location() As Point
        Get
            Return _Location
        End Get
        Set(ByVal value As Point)
            _Location = value
        End Set
    End Property

    <XmlAttribute("usehelpprovider")> _
    Public Property UseHelpProvider() As Boolean
        Get
            Return _UseHelpProvider
        End Get
        Set(ByVal value As Boolean)
            _UseHelpProvider = value
        End Set
    End Property

    <XmlAttribute("helpkeyword")> _
    Public Property HelpKeyword() As String
        Get
            Return _HelpKeyword
        End Get
        Set(ByVal value As String)
            _HelpKeyword = value
        End Set
    End Property

    <XmlAttribute("helpnavigator")> _
    Public Property HelpNavigator() As HelpNavigator
        Get
            Return _HelpNavigator
        End Get
        Set(ByVal value As HelpNavigator)
            _HelpNavigator = value
        End Set
    End Property

    <XmlElement("helpstring")> _
    Public Property HelpString() As String
        Get
            Return _HelpString
        End Get
        Set(ByVal value As String)
            _HelpString = value
        End Set
    End Property

    <XmlAttribute("showhelp")> _
    Public Property ShowHelp() As Boolean
        Get
            Return _ShowHelp
        End Get
        Set(ByVal value As Boolean)
            _ShowHelp = value
        End Set
    End Property

    ''' <summary>
    ''' Nested controls, such as the controls of a panel or a user control.
    ''' </summary>
    <XmlElement("control")> _
    Public Property Controls() As List(Of Control)
        Get
            Return _Controls
        End Get
        Set(ByVal value As List(Of Control))
            _Controls = value
        End Set
    End Property


    ''' <summary>
    ''' Strings are immutable and Size and Point are structures copied on assignment, so no field of
    ''' the copy is shared in a way that a change to the original could reach. The tests expect
    ''' GetControlByName to hand back such a copy: the Panel1 entry it returns is not the same
    ''' object as the one in the form's list.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' The nested controls are cloned too, so the copy carries its own entries.
        Dim obj As New Control
        With obj
            .Name = _Name
            .Type = _Type
            .Text = _Text
            .Rtf = _Rtf
            .ToolTip = _ToolTip
            .AutoSize = _AutoSize
            .Size = _Size
            .Location = _Location
            .UseHelpProvider = _UseHelpProvider
            .HelpKeyword = _HelpKeyword
            .HelpNavigator = _HelpNavigator
            .HelpString = _HelpString
            .ShowHelp = _ShowHelp
            For Each ctrl As Control In _Controls
                .Controls.Add(CType(ctrl.Clone, Control))
            Next
        End With
        Clone = obj
    End Function
End Class
