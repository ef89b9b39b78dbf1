' Stand-in for Word (Microsoft.Office.Interop.Word), a host program that can't be had here. A document keeps
' its text, paragraph formats, page numbering and custom properties; SaveAs writes it through NPOI (XWPF)
' and Documents.Add(file) reads such a file back.
Imports System.Diagnostics
Imports System.IO
Imports System.Text
Imports NPOI.XWPF.UserModel

Namespace Microsoft.Office.Interop.Word
    Public Enum WdHeaderFooterIndex
        wdHeaderFooterPrimary = 1
    End Enum
    Public Enum WdPageNumberStyle
        wdPageNumberStyleArabic = 0
    End Enum
    Public Enum WdSeparatorType
        wdSeparatorHyphen = 0
    End Enum

    Public Class Application
        Public ReadOnly Property Documents As New Documents()
        Private m_bVisible As Boolean
        Private Shared m_iShown As Integer

        ' Showing the documents: each open one is written as a .docx file into the folder
        ' "Word stand-in" under the temp folder, and its path goes to standard output.
        Public Property Visible As Boolean
            Get
                Return m_bVisible
            End Get
            Set(ByVal value As Boolean)
                m_bVisible = value
                If Not value Then Return
                Dim sFolder As String = Path.Combine(Path.GetTempPath(), "Word stand-in")
                Directory.CreateDirectory(sFolder)
                For Each doc As Document In Documents
                    m_iShown += 1
                    Dim sFile As String = Path.Combine(sFolder, Process.GetCurrentProcess().Id & "-" & m_iShown & ".docx")
                    doc.Write(sFile)
                    Console.WriteLine(sFile)
                Next
            End Set
        End Property
        Public ReadOnly Property ActiveDocument As Document
            Get
                Return Documents.Active
            End Get
        End Property
        ''' <summary>
        ''' SaveChanges is ignored here and in Document.Close, and unsaved documents are dropped
        ''' unasked; Word saves, discards or prompts as that argument says.
        ''' </summary>
        Public Sub Quit(Optional ByVal SaveChanges As Object = Nothing)
            Documents.List.Clear()
            Documents.Active = Nothing
        End Sub
    End Class

    Public Class Documents
        Implements IEnumerable
        Friend ReadOnly List As New List(Of Document)
        Friend Active As Document
        ' A new empty document, or one read from the file given as template.
        Public Function Add(Optional ByVal Template As Object = Nothing) As Document
            Active = New Document(Me)
            If Template IsNot Nothing Then Active.Load(CStr(Template))
            List.Add(Active)
            Return Active
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class Document
        Private ReadOnly m_oDocs As Documents
        Friend ReadOnly Text As New StringBuilder()
        Friend ReadOnly BoldParagraphs As New HashSet(Of Integer)
        Private ReadOnly m_oSection As New Section()
        Public ReadOnly Property CustomDocumentProperties As New Microsoft.Office.Core.DocumentProperties()
        Public Property Saved As Boolean
        Public Property FullName As String

        Friend Sub New(ByVal docs As Documents)
            m_oDocs = docs
        End Sub

        Public ReadOnly Property Content As Range
            Get
                Return New Range(Me, -1)
            End Get
        End Property

        ''' <summary>
        ''' Index is ignored and the one section is returned; Word raises an error for an index past
        ''' the document's last section.
        ''' </summary>
        Public Function Sections(ByVal Index As Integer) As Section
            Return m_oSection
        End Function

        Friend Function ParagraphTexts() As String()
            Dim s As String = Text.ToString().Replace(vbCrLf, vbCr).Replace(vbLf, vbCr)
            If s.EndsWith(vbCr) Then s = s.Substring(0, s.Length - 1)
            Return s.Split(CChar(vbCr))
        End Function

        ''' <summary>
        ''' Only text, bold paragraphs and custom properties reach the file; unlike Word, headers,
        ''' footers and page numbering are lost.
        ''' </summary>
        Public Sub SaveAs(Optional ByVal FileName As Object = Nothing)
            FullName = CStr(FileName)
            Write(FullName)
            Saved = True
        End Sub

        Friend Sub Write(ByVal sFile As String)
            Dim doc As New XWPFDocument()
            Dim texts() As String = ParagraphTexts()
            For i As Integer = 0 To texts.Length - 1
                Dim run As XWPFRun = doc.CreateParagraph().CreateRun()
                run.SetText(texts(i))
                run.IsBold = BoldParagraphs.Contains(i + 1)
            Next
            For Each p As Microsoft.Office.Core.DocumentProperty In CustomDocumentProperties
                doc.GetProperties().CustomProperties.AddProperty(p.Name, CStr(p.Value))
            Next
            Using fs As New FileStream(sFile.Replace("\"c, Path.DirectorySeparatorChar), FileMode.Create)
                doc.Write(fs)
            End Using
        End Sub

        Friend Sub Load(ByVal sFile As String)
            FullName = sFile
            Dim doc As XWPFDocument
            Using fs As New FileStream(sFile.Replace("\"c, Path.DirectorySeparatorChar), FileMode.Open, FileAccess.Read)
                doc = New XWPFDocument(fs)
            End Using
            For Each para As XWPFParagraph In doc.Paragraphs
                If para.Runs.Count > 0 AndAlso para.Runs(0).IsBold Then BoldParagraphs.Add(ParagraphTexts().Length + If(Text.Length = 0, 0, 1))
                Text.Append(para.Text & vbCr)
            Next
            For Each p As NPOI.OpenXmlFormats.CT_Property In doc.GetProperties().CustomProperties.GetUnderlyingProperties().GetPropertyList()
                CustomDocumentProperties.Add(p.name, False, 4, p.Item)
            Next
            Saved = True
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
            m_oDocs.List.Remove(Me)
            If m_oDocs.Active Is Me Then m_oDocs.Active = If(m_oDocs.List.Count > 0, m_oDocs.List(m_oDocs.List.Count - 1), Nothing)
        End Sub
    End Class

    ' The whole text of a document (index -1), or one paragraph of it (1-based).
    Public Class Range
        Private ReadOnly m_oDoc As Document
        Private ReadOnly m_iPara As Integer
        Friend Sub New(ByVal doc As Document, ByVal para As Integer)
            m_oDoc = doc
            m_iPara = para
        End Sub
        ''' <summary>
        ''' Text always goes to the end of the whole document, even on a one-paragraph range; Word
        ''' inserts it at the end of this range and extends the range.
        ''' </summary>
        Public Sub InsertAfter(ByVal Text As String)
            m_oDoc.Text.Append(Text)
            m_oDoc.Saved = False
        End Sub
        Public ReadOnly Property Text As String
            Get
                If m_iPara < 0 Then Return m_oDoc.Text.ToString()
                Return m_oDoc.ParagraphTexts()(m_iPara - 1)
            End Get
        End Property
        Public ReadOnly Property Paragraphs As Paragraphs
            Get
                Return New Paragraphs(m_oDoc)
            End Get
        End Property
        ''' <summary>
        ''' Bold is kept per paragraph number only, so on Content (-1) setting it bolds no text,
        ''' where Word bolds the whole range.
        ''' </summary>
        Public Property Bold As Object
            Get
                Return m_oDoc.BoldParagraphs.Contains(m_iPara)
            End Get
            Set(ByVal value As Object)
                If CBool(value) Then m_oDoc.BoldParagraphs.Add(m_iPara) Else m_oDoc.BoldParagraphs.Remove(m_iPara)
            End Set
        End Property
    End Class

    Public Class Paragraphs
        Private ReadOnly m_oDoc As Document
        Friend Sub New(ByVal doc As Document)
            m_oDoc = doc
        End Sub
        Public Function Item(ByVal Index As Integer) As Paragraph
            Return New Paragraph(New Range(m_oDoc, Index))
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return m_oDoc.ParagraphTexts().Length
            End Get
        End Property
    End Class

    Public Class Paragraph
        Public ReadOnly Property Range As Range
        Friend Sub New(ByVal rng As Range)
            Range = rng
        End Sub
    End Class

    Public Class Section
        Private ReadOnly m_oHeader As New HeaderFooter()
        Private ReadOnly m_oFooter As New HeaderFooter()
        ''' <summary>
        ''' Index is ignored here and in Footers, so every header kind is one shared object; Word
        ''' keeps the primary, first-page and even-page ones apart.
        ''' </summary>
        Public Function Headers(ByVal Index As WdHeaderFooterIndex) As HeaderFooter
            Return m_oHeader
        End Function
        Public Function Footers(ByVal Index As WdHeaderFooterIndex) As HeaderFooter
            Return m_oFooter
        End Function
    End Class

    Public Class HeaderFooter
        Public ReadOnly Property PageNumbers As New PageNumbers()
    End Class

    ' Page numbering as set; Add records where numbers are placed.
    Public Class PageNumbers
        Public Property NumberStyle As WdPageNumberStyle
        Public Property HeadingLevelForChapter As Integer
        Public Property IncludeChapterNumber As Boolean
        Public Property ChapterPageSeparator As WdSeparatorType
        Public Property RestartNumberingAtSection As Boolean
        Public Property StartingNumber As Integer
        Public ReadOnly Added As New List(Of Object())
        Public Sub Add(Optional ByVal PageNumberAlignment As Object = Nothing, Optional ByVal FirstPage As Object = Nothing)
            Added.Add(New Object() {PageNumberAlignment, FirstPage})
        End Sub
    End Class

End Namespace
