' Holds one translated message as an ID and a text, looked up by ID in the language's message
' list. The text is serialized as a CDATA "text" element through TextCDATA, while the serializer
' ignores Text itself.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.ComponentModel

''' <summary>
''' Message Class of Language object.
''' </summary>
''' <remarks>Here you can store all text for Messages (MsgBox's) from you application.</remarks>
<Serializable(), XmlRoot("message"), Description("Message Class of Language object."), DisplayName("Message")> _
Public Class Message
    Implements ICloneable

    Private _ID As String = ""
    Private _Text As String = ""
    Private _TextCDATA As XmlCDataSection = Nothing

    <XmlAttribute("id"), [ReadOnly](True), Category("Message"), Description("Unique Message ID.")> _
    Public Property ID() As String
        Get
            Return _ID
        End Get
        Set(ByVal value As String)
            _ID = value
        End Set
    End Property

    <XmlIgnore(), Category("Message"), Description("Message Text [ Click (...) button to edit message text ]."), [ReadOnly](False)> _
    Public Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            _Text = value
        End Set
    End Property

    ''' <summary>
    ''' Each read builds a fresh CDATA node from _Text, so serialization always writes the current
    ''' Text. During deserialization the setter copies the node's value back into Text.
    ''' </summary>
    <XmlElement("text"), Browsable(False)> _
    Public Property TextCDATA() As XmlCDataSection
        Get
            Dim xmlDoc As New XmlDocument
            _TextCDATA = xmlDoc.CreateCDataSection(_Text)
            Return _TextCDATA
        End Get
        Set(ByVal value As XmlCDataSection)
            _TextCDATA = value
            _Text = _TextCDATA.Value
        End Set
    End Property


    ''' <summary>
    ''' Copies only ID and Text. The CDATA node is rebuilt from Text on its next read.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim obj As New Message
        With obj
            .ID = _ID
            .Text = _Text
        End With
        Clone = obj
    End Function
End Class
