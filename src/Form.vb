Imports System.Xml.Serialization
Imports System.ComponentModel

''' <summary>
''' Form Class of Language object.
''' </summary>
''' <remarks>Here you can store the caption, help settings and controls of one form from your application.</remarks>
<Serializable(), XmlRoot("form"), Description("Form Class of Language object."), DisplayName("Form")> _
Public Class Form

    Private _Name As String = ""
    Private _Text As String = ""
    Private _UseHelpProvider As Boolean = False
    Private _ShowHelp As Boolean = False
    Private _HelpNamespace As String = ""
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

    <XmlElement("text")> _
    Public Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            _Text = value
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
    ''' File name of the help file, looked up in the Help folder beside the executable.
    ''' </summary>
    <XmlAttribute("helpnamespace")> _
    Public Property HelpNamespace() As String
        Get
            Return _HelpNamespace
        End Get
        Set(ByVal value As String)
            _HelpNamespace = value
        End Set
    End Property

    <XmlElement("control")> _
    Public Property Controls() As List(Of Control)
        Get
            Return _Controls
        End Get
        Set(ByVal value As List(Of Control))
            _Controls = value
        End Set
    End Property
End Class
