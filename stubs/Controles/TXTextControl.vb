' Stand-in for TX Text Control, which is not served here: a read-only document view built on
' Windows Forms' RichTextBox. RTF loads for real; a .docx shows the document's text, read from its
' word/document.xml; a binary Word .doc, which no served package reads, shows a message saying so.
Imports System.IO
Imports System.IO.Compression
Imports System.Xml.Linq

Namespace TXTextControl
    ''' <summary>
    ''' Load picks the reader from the StreamType it is given, not from the file's extension. For
    ''' WordprocessingML, the text runs of each paragraph are joined and line feeds separate the
    ''' paragraphs.
    ''' </summary>
    Public Enum StreamType
        MSWord
        RichTextFormat
        WordprocessingML
    End Enum

    Public Enum BorderStyle
        None
        FixedSingle
    End Enum

    Public Enum EditMode
        Edit
        [ReadOnly]
    End Enum

    Public Enum ViewMode
        Normal
    End Enum

    Public Class LoadSettings
    End Class

    Public Class PageMargins
        Public Property Left As Integer
        Public Property Right As Integer
        Public Property Top As Integer
        Public Property Bottom As Integer
    End Class

    Public Class TextControl
        Inherits RichTextBox

        Public Sub New()
            ' The control starts read-only, whereas TX Text Control starts in Edit mode.
            [ReadOnly] = True
        End Sub

        Public ReadOnly Property PageMargins As New PageMargins
        Public Property ViewMode As ViewMode

        Public Shadows Property BorderStyle As BorderStyle
            Get
                Return If(MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None, BorderStyle.None, BorderStyle.FixedSingle)
            End Get
            Set(ByVal value As BorderStyle)
                MyBase.BorderStyle = If(value = BorderStyle.None, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.FixedSingle)
            End Set
        End Property

        Public Property EditMode As EditMode
            Get
                Return If([ReadOnly], EditMode.ReadOnly, EditMode.Edit)
            End Get
            Set(ByVal value As EditMode)
                [ReadOnly] = (value = EditMode.ReadOnly)
            End Set
        End Property

        ''' <summary>
        ''' Asks for the file to load.
        ''' </summary>
        Public Overloads Sub Load(ByVal streamType As StreamType, ByVal settings As LoadSettings)
            Using dialogo As New OpenFileDialog
                If dialogo.ShowDialog() = DialogResult.OK Then Load(dialogo.FileName, streamType, settings)
            End Using
        End Sub

        Public Overloads Sub Load(ByVal path As String, ByVal streamType As StreamType, ByVal settings As LoadSettings)
            Select Case streamType
                Case StreamType.RichTextFormat
                    LoadFile(path, RichTextBoxStreamType.RichText)
                Case StreamType.WordprocessingML
                    Dim w As XNamespace = "http://schemas.openxmlformats.org/wordprocessingml/2006/main"
                    Using arquivo As ZipArchive = ZipFile.OpenRead(path)
                        Using xml As Stream = arquivo.GetEntry("word/document.xml").Open()
                            Text = String.Join(vbLf, XDocument.Load(xml).Descendants(w + "p").Select(Function(p) String.Concat(p.Descendants(w + "t").Select(Function(t) t.Value))))
                        End Using
                    End Using
                Case Else
                    Text = "Não é possível exibir documentos do Word 97-2003 (.doc): salve-o como .docx ou .rtf para visualizá-lo."
            End Select
        End Sub
    End Class
End Namespace
