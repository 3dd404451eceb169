' Shows an HTML report in a WebBrowser control, lets the user print-preview it or save it as UTF-8
' HTML, and provides a nested builder that assembles such a report as an XmlDocument.
' HtmlReportDoc creates the html, head, title and body skeleton once and exposes the body through
' a root HtmlBlock. Each HtmlBlock wraps one element and appends children to it; its Create
' methods return a new HtmlBlock around the child, so content nests by calling on the returned
' block. Tables go through HtmlReportTableBlock, whose first row is reserved for headers added by
' AddColumn, while AddRow appends data rows whose cells are again HtmlBlocks. The finished markup
' reaches the form either as the document object, serialized through ToString, or as a ready
' string through the second constructor.
Imports System.IO
Imports System.Text
Imports System.Drawing.Imaging

Public Class frmReport1_0

    ''' <summary>
    ''' File name first proposed by the save dialog; after a successful dialog the chosen path
    ''' replaces it only locally in btnSaveAs_Click, so each new save starts from this value again.
    ''' </summary>
    Private _defaultSaveFileName As String
    Public Sub New(ByVal doc As HtmlReportDoc, ByVal defaultSaveFileName As String)
        'zavolame inicializacnu proceduru formulara
        InitializeComponent()

        _defaultSaveFileName = defaultSaveFileName
        ' With no name supplied, the report title is proposed instead; it is "Report" unless the
        ' caller changed Title.
        If String.IsNullOrEmpty(_defaultSaveFileName) Then _defaultSaveFileName = doc.Title
        Me.Text = doc.Title
        ' The markup is the OuterXml of the builder, loaded straight into the browser without
        ' writing a temporary file.
        WebBrowser1.DocumentText = doc.ToString()
        ' Makes the Esc key trigger btnCancel, which closes the form.
        Me.CancelButton = btnCancel
    End Sub

    ''' <summary>
    ''' Variant for HTML that is already built; here the window caption is the file name and there
    ''' is no fallback when it is empty.
    ''' </summary>
    Public Sub New(ByVal html_content As String, ByVal defaultSaveFileName As String)
        'zavolame inicializacnu proceduru formulara
        InitializeComponent()
        _defaultSaveFileName = defaultSaveFileName
        Me.Text = _defaultSaveFileName
        WebBrowser1.DocumentText = html_content
        Me.CancelButton = btnCancel
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' Printing is delegated to the browser's own preview dialog, so page-break styles written
        ' by InsertPageBreak take effect there.
        WebBrowser1.ShowPrintPreviewDialog()
    End Sub

    Private Sub btnSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveAs.Click
        Dim pom_file_name As String = _defaultSaveFileName
        ' Loops so that a failed write reopens the dialog with the last chosen path; it ends only
        ' on a successful write or when the user cancels.
        While True
            Try
                Dim file_content() As Byte
                Using objfrm = New SaveFileDialog
                    objfrm.FileName = pom_file_name
                    objfrm.DefaultExt = "html"
                    ' Produces "html|*.html|*.*|*.*", two filter entries whose display text is the
                    ' pattern itself.
                    objfrm.Filter = objfrm.DefaultExt & "|*." & objfrm.DefaultExt & "|*.*|*.*"
                    If objfrm.ShowDialog = DialogResult.OK Then
                        ' Remembered so that a retry after an error proposes the same path again.
                        pom_file_name = objfrm.FileName
                    Else
                        ' Cancelling leaves without writing anything; the Using block still
                        ' disposes the dialog.
                        Exit Sub
                    End If
                End Using
                ' Encoded as UTF-8 to match the charset declared by the meta element the builder
                ' creates; WriteAllBytes with append False replaces an existing file.
                file_content = Encoding.UTF8.GetBytes(WebBrowser1.DocumentText)
                My.Computer.FileSystem.WriteAllBytes(pom_file_name, file_content, False)
                Exit While
            Catch ex As Exception
                ' Any failure, such as a locked file or missing rights, is shown as a warning and
                ' the loop offers the dialog again.
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            End Try
        End While

    End Sub

#Region "Vlastnost MaximalizovatPoZobrazeni"

    ''' <summary>
    ''' Defaults to True, so the report opens maximized unless the caller sets this to False before
    ''' the form is first activated.
    ''' </summary>
    Private _MaximalizovatPoZobrazeni As Boolean = True
    ''' <summary>
    ''' Ak ju nastavim na TRUE tak sa okno ihned po zobrazeni maximalizuje na celu obrazovku
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MaximalizovatPoZobrazeni() As Boolean
        Get
            Return _MaximalizovatPoZobrazeni
        End Get
        Set(ByVal value As Boolean)
            _MaximalizovatPoZobrazeni = value
        End Set
    End Property
    'Maximalizuje sa iba pri prvom Aktivovani
    Private _aktivizovalSom As Boolean = False
    ''' <summary>
    ''' Activated fires every time the form regains focus; the flag restricts maximizing to the
    ''' first activation so a size the user chooses later is not overridden.
    ''' </summary>
    Private Sub Me_Activated(sender As System.Object, e As System.EventArgs) Handles Me.Activated
        If _aktivizovalSom Then Exit Sub
        _aktivizovalSom = True
        If MaximalizovatPoZobrazeni Then
            Me.WindowState = FormWindowState.Maximized
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Formatting helpers shared by the nested block classes.
    ''' </summary>
    Private Class HtmlHelper
        'spravi na prislusnom prvku HTML Align ako textovy atribut
        Public Shared Sub HtmlElementAddTextAlignAttribute(ByVal elem As Xml.XmlElement, ByVal textAlign As HtmlReportDoc.HtmlBlock.HtmlReportTableBlock.E_TableColumnAlign)
            ' Maps the enum to an HTML align attribute; none leaves the element untouched.
            Dim alignText As String
            Select Case textAlign
                Case HtmlReportDoc.HtmlBlock.HtmlReportTableBlock.E_TableColumnAlign.center
                    alignText = "center"
                Case HtmlReportDoc.HtmlBlock.HtmlReportTableBlock.E_TableColumnAlign.justify
                    alignText = "justify"
                Case HtmlReportDoc.HtmlBlock.HtmlReportTableBlock.E_TableColumnAlign.left
                    alignText = "left"
                Case HtmlReportDoc.HtmlBlock.HtmlReportTableBlock.E_TableColumnAlign.right
                    alignText = "right"
                Case HtmlReportDoc.HtmlBlock.HtmlReportTableBlock.E_TableColumnAlign.none
                    Exit Sub
                ' A value outside the enum yields an empty string, so no attribute is appended.
                Case Else
                    alignText = ""
            End Select
            If Not String.IsNullOrEmpty(alignText) Then
                Dim newAttr = elem.OwnerDocument.CreateAttribute("align")
                newAttr.Value = alignText
                elem.Attributes.Append(newAttr)
            End If
        End Sub

        Public Shared Function ConvertToHtmlColor(ByVal cc As Drawing.Color) As String
            ' Uppercase hex with a leading #, alpha dropped; for example RGB 255, 128, 0 gives
            ' "#FF8000".
            Return String.Format("#{0:X2}{1:X2}{2:X2}", cc.R, cc.G, cc.B)
        End Function
    End Class

    ''' <summary>
    ''' Owns the XmlDocument for one report; everything the blocks create is attached somewhere
    ''' under its body element.
    ''' </summary>
    Public Class HtmlReportDoc

        ''' <summary>
        ''' Block classes reach this same document through OwnerDocument, so every element they
        ''' create belongs to it.
        ''' </summary>
        Private _xml_doc As Xml.XmlDocument = New Xml.XmlDocument
        Private _xml_body As Xml.XmlElement
        Private _root_html_block As HtmlReportDoc.HtmlBlock
        ''' <summary>
        ''' The title's text node itself is kept so the Title property can read and rewrite it in
        ''' place.
        ''' </summary>
        Private _Title As Xml.XmlNode

        Public Sub New()

            'definuje html, head,title a body element

            Dim xml_html As Xml.XmlElement

            xml_html = _xml_doc.CreateElement("html")
            _xml_doc.AppendChild(xml_html)
            Dim xml_head As Xml.XmlElement

            xml_head = _xml_doc.CreateElement("head")
            xml_html.AppendChild(xml_head)

            Dim xml_meta As Xml.XmlElement
            Dim newAttr As Xml.XmlAttribute
            ' Declares UTF-8, matching the byte encoding used by Save and by the form's save
            ' button.
            xml_meta = _xml_doc.CreateElement("meta")
            newAttr = _xml_doc.CreateAttribute("http-equiv")
            newAttr.Value = "Content-Type"
            xml_meta.Attributes.Append(newAttr)
            newAttr = _xml_doc.CreateAttribute("content")
            newAttr.Value = "text/html; charset=utf-8"
            xml_meta.Attributes.Append(newAttr)
            xml_head.AppendChild(xml_meta)

            Dim xml_title As Xml.XmlElement
            xml_title = _xml_doc.CreateElement("title")
            _Title = _xml_doc.CreateTextNode("Report")
            xml_title.AppendChild(_Title)
            xml_head.AppendChild(xml_title)

            _xml_body = _xml_doc.CreateElement("body")
            xml_html.AppendChild(_xml_body)

            ' Root block around body; all report content is appended beneath it.
            _root_html_block = New HtmlBlock(_xml_body)

        End Sub

        Public Property Title() As String
            Get
                Return _Title.Value
            End Get
            Set(ByVal value As String)
                _Title.Value = value
            End Set
        End Property

        Private _BackColor As Drawing.Color

        Public Property BackColor() As Drawing.Color
            Get
                Return _BackColor
            End Get
            Set(ByVal value As Drawing.Color)
                _BackColor = value

                Dim newAttr As Xml.XmlAttribute
                ' An existing bgcolor attribute is reused, so setting the color repeatedly
                ' replaces the value instead of adding a second attribute.
                newAttr = _xml_body.Attributes("bgcolor")
                If IsNothing(newAttr) Then
                    newAttr = _xml_doc.CreateAttribute("bgcolor")
                    _xml_body.Attributes.Append(newAttr)
                End If
                ' Lowercase hex without a leading #, unlike ConvertToHtmlColor; RGB 255, 128, 0
                ' gives "ff8000".
                newAttr.Value = String.Format("{0:x2}{1:x2}{2:x2}", value.R, value.G, value.B)
            End Set
        End Property

        Public ReadOnly Property RootHtmlBlock() As HtmlBlock
            Get
                Return _root_html_block
            End Get
        End Property

        Public Overrides Function ToString() As String
            ' Serialized as XML, so childless elements such as br come out self-closed, and no
            ' doctype is written because none was created.
            Return _xml_doc.OuterXml
        End Function

        ''' <summary>
        ''' Writes the same UTF-8 bytes the form saves, replacing any existing file.
        ''' </summary>
        Public Sub Save(ByVal fname As String)

            Dim file_content() As Byte
            file_content = Encoding.UTF8.GetBytes(ToString)
            My.Computer.FileSystem.WriteAllBytes(fname, file_content, False)

        End Sub

        ''' <summary>
        ''' Wraps one element of the report; every method appends at the end of it, so call order
        ''' equals document order.
        ''' </summary>
        Public Class HtmlBlock
            Private _xmlBlock As Xml.XmlElement

            Public Sub New(ByVal xmlBlock As Xml.XmlElement)
                _xmlBlock = xmlBlock
            End Sub

            Public ReadOnly Property XmlBlock() As Xml.XmlElement
                Get
                    Return _xmlBlock
                End Get
            End Property

            ''' <summary>
            ''' Adds the text inside a span; InnerText escapes characters that would otherwise be
            ''' read as markup.
            ''' </summary>
            Public Sub AddText(ByVal txt As String, _
                               Optional ByVal textColor As Drawing.Color = Nothing, _
                               Optional ByVal backColor As Drawing.Color = Nothing, _
                               Optional ByVal borderWidthPx As Integer = 0)

                Dim xml_aux As Xml.XmlElement
                Dim newAttr As Xml.XmlAttribute
                Dim StyleContent As String

                xml_aux = XmlBlock.OwnerDocument.CreateElement("span") 'definuje text s urcitou farbou, zvyraznenim atd..
                xml_aux.InnerText = txt

                newAttr = xml_aux.OwnerDocument.CreateAttribute("style")
                StyleContent = ""
                ' Each style part starts with a semicolon, so border 2 with red text gives
                ' ";border-width: 2px ; border-style:solid;color:#FF0000".
                If borderWidthPx > 0 Then StyleContent &= String.Format(";border-width: {0}px ; border-style:solid", borderWidthPx)
                ' An omitted Color arrives as Color.Empty, not Nothing; IsNothing on a structure
                ' is False, so the ToArgb test is what skips it, and a color whose ARGB value is 0
                ' is skipped too.
                If Not IsNothing(textColor) AndAlso Not textColor.ToArgb = 0 Then StyleContent &= ";color:" & HtmlHelper.ConvertToHtmlColor(textColor)
                If Not IsNothing(backColor) AndAlso Not backColor.ToArgb = 0 Then StyleContent &= ";background-color:" & HtmlHelper.ConvertToHtmlColor(backColor)

                newAttr.Value = StyleContent
                ' The style attribute is attached only when at least one part was added.
                If Not String.IsNullOrEmpty(StyleContent) Then
                    xml_aux.Attributes.Append(newAttr)
                End If

                XmlBlock.AppendChild(xml_aux)

            End Sub

            ''' <summary>
            ''' Re-encodes the image as JPEG, shrinking both sides by one percent per pass until the
            ''' base64 text is under 32768 characters, and returns the final size through the ByRef
            ''' arguments.
            ''' </summary>
            Private Function ZmensiObrazokNaMax32kbBase64(ByVal picture_file() As Byte, _
                                                          ByRef sirka_px As Integer, _
                                                          ByRef vyska_px As Integer) As String
                ' Zeroed first, so if the bytes cannot be decoded the caller receives 0 x 0
                ' together with an empty string.
                sirka_px = 0
                vyska_px = 0

                Dim pic_base64 As String = ""
                Try
                    Using ms2 = New MemoryStream(picture_file)
                        Using original_bmp = New Bitmap(ms2)
                            sirka_px = original_bmp.Width
                            vyska_px = original_bmp.Height
                            While True
                                ' Each pass scales from the original bitmap rather than the
                                ' previous result, so quality loss does not accumulate; a 1000 x
                                ' 800 image that is still too large becomes 990 x 792, then 980 x
                                ' 784.
                                Using resized_bmp = New Bitmap(original_bmp, sirka_px, vyska_px)
                                    Using ms3 = New MemoryStream
                                        resized_bmp.Save(ms3, ImageFormat.Jpeg)
                                        ms3.Flush()
                                        pic_base64 = Convert.ToBase64String(ms3.ToArray)
                                        If pic_base64.Length >= 32768 Then
                                            'musim zmensit
                                            sirka_px = CInt(sirka_px * 0.99)
                                            vyska_px = CInt(vyska_px * 0.99)
                                        Else
                                            ' Reads back the real size of the bitmap that fitted,
                                            ' which becomes the img width and height.
                                            sirka_px = resized_bmp.Width
                                            vyska_px = resized_bmp.Height
                                            Exit While
                                        End If
                                    End Using
                                End Using
                            End While
                        End Using
                    End Using
                Catch ex As Exception

                End Try
                ' The catch swallows every error, so a failure returns whatever text and size were
                ' reached before it.
                Return pic_base64
            End Function

            ''' <summary>
            ''' Embeds the picture as a data URI so the saved HTML needs no separate image file; the
            ''' type is always JPEG because the helper re-encodes.
            ''' </summary>
            Public Sub AddPictureFile(ByVal fileContent() As Byte)

                Dim newAttr As Xml.XmlAttribute

                Dim pic_base64 As String = ""

                Dim picture_width_px As Integer = 0
                Dim picture_height_px As Integer = 0
                pic_base64 = ZmensiObrazokNaMax32kbBase64(fileContent, picture_width_px, picture_height_px)


                Dim sType As String
                sType = "data:image/jpeg;base64,"
                sType &= pic_base64

                Dim xml_img As Xml.XmlElement

                xml_img = XmlBlock.OwnerDocument.CreateElement("img")
                newAttr = xml_img.OwnerDocument.CreateAttribute("src")
                newAttr.Value = sType
                xml_img.Attributes.Append(newAttr)
                newAttr = xml_img.OwnerDocument.CreateAttribute("alt")
                newAttr.Value = ""
                xml_img.Attributes.Append(newAttr)
                newAttr = xml_img.OwnerDocument.CreateAttribute("width")
                ' If the helper failed, the src holds only the prefix and both sizes come out as
                ' "0px".
                newAttr.Value = CStr(picture_width_px) & "px"
                xml_img.Attributes.Append(newAttr)

                newAttr = xml_img.OwnerDocument.CreateAttribute("height")
                newAttr.Value = CStr(picture_height_px) & "px"
                xml_img.Attributes.Append(newAttr)

                XmlBlock.AppendChild(xml_img)


            End Sub

            ''' <summary>
            ''' Appends a br element as a line break.
            ''' </summary>
            Public Sub InsertNewLine()

                Dim xml_aux As Xml.XmlElement
                xml_aux = XmlBlock.OwnerDocument.CreateElement("br") 'definuje zlom riadku
                XmlBlock.AppendChild(xml_aux)

            End Sub

            ''' <summary>
            ''' Appends an empty paragraph whose style starts a new page when printed.
            ''' </summary>
            Public Sub InsertPageBreak()

                Dim xml_aux As Xml.XmlElement
                Dim newAttr As Xml.XmlAttribute

                xml_aux = XmlBlock.OwnerDocument.CreateElement("p")

                newAttr = XmlBlock.OwnerDocument.CreateAttribute("style")
                newAttr.Value = "page-break-before: always"
                xml_aux.Attributes.Append(newAttr)

                XmlBlock.AppendChild(xml_aux)

            End Sub

            ''' <summary>
            ''' Appends a b element and returns a block around it; text added to the returned block
            ''' is bold while this block keeps appending after it.
            ''' </summary>
            Public Function CreateBoldBlock() As HtmlBlock
                Dim xml_aux As Xml.XmlElement

                xml_aux = XmlBlock.OwnerDocument.CreateElement("b")
                XmlBlock.AppendChild(xml_aux)
                Return New HtmlBlock(xml_aux)

            End Function

            Public Function CreateItalicBlock() As HtmlBlock
                Dim xml_aux As Xml.XmlElement

                xml_aux = XmlBlock.OwnerDocument.CreateElement("i")
                XmlBlock.AppendChild(xml_aux)
                Return New HtmlBlock(xml_aux)

            End Function

            ''' <summary>
            ''' The heading methods follow the same pattern as the bold and italic blocks, differing
            ''' only in the element name.
            ''' </summary>
            Public Function CreateH1Block() As HtmlBlock
                Dim xml_aux As Xml.XmlElement

                xml_aux = XmlBlock.OwnerDocument.CreateElement("h1")
                XmlBlock.AppendChild(xml_aux)
                Return New HtmlBlock(xml_aux)

            End Function

            Public Function CreateH2Block() As HtmlBlock
                Dim xml_aux As Xml.XmlElement

                xml_aux = XmlBlock.OwnerDocument.CreateElement("h2")
                XmlBlock.AppendChild(xml_aux)
                Return New HtmlBlock(xml_aux)

            End Function

            Public Function CreateH3Block() As HtmlBlock
                Dim xml_aux As Xml.XmlElement

                xml_aux = XmlBlock.OwnerDocument.CreateElement("h3")
                XmlBlock.AppendChild(xml_aux)
                Return New HtmlBlock(xml_aux)

            End Function

            Public Function CreateH4Block() As HtmlBlock
                Dim xml_aux As Xml.XmlElement

                xml_aux = XmlBlock.OwnerDocument.CreateElement("h4")
                XmlBlock.AppendChild(xml_aux)
                Return New HtmlBlock(xml_aux)

            End Function

            ''' <summary>
            ''' Returns a block around a font element; size and face are written only when given.
            ''' </summary>
            Public Function CreateFontBlock(ByVal color As Drawing.Color, ByVal size As Integer, ByVal fontname As String) As HtmlBlock

                Dim xml_aux As Xml.XmlElement
                Dim newAttr As Xml.XmlAttribute

                xml_aux = XmlBlock.OwnerDocument.CreateElement("font")
                XmlBlock.AppendChild(xml_aux)
                ' IsNothing on a Color structure is always False, so the color attribute is
                ' written on every call and Color.Empty gives "#000000".
                If Not IsNothing(color) Then
                    newAttr = XmlBlock.OwnerDocument.CreateAttribute("color")
                    newAttr.Value = String.Format("#{0:x2}{1:x2}{2:x2}", color.R, color.G, color.B)
                    xml_aux.Attributes.Append(newAttr)
                End If

                If size > 0 Then
                    newAttr = XmlBlock.OwnerDocument.CreateAttribute("size")
                    ' The Integer is converted to text implicitly, so 3 becomes "3".
                    newAttr.Value = size
                    xml_aux.Attributes.Append(newAttr)
                End If

                If Not String.IsNullOrEmpty(fontname) Then
                    newAttr = XmlBlock.OwnerDocument.CreateAttribute("face")
                    newAttr.Value = fontname
                    xml_aux.Attributes.Append(newAttr)
                End If

                Return New HtmlBlock(xml_aux)
            End Function

            ''' <summary>
            ''' The border attribute appears only for a positive width, while the table always spans
            ''' the full width; the returned object already contains its header row.
            ''' </summary>
            Public Function AddTable(ByVal border_width_px As Integer) As HtmlReportTableBlock

                Dim xml_aux As Xml.XmlElement
                Dim newAttr As Xml.XmlAttribute

                xml_aux = XmlBlock.OwnerDocument.CreateElement("table")
                XmlBlock.AppendChild(xml_aux)

                If border_width_px > 0 Then
                    newAttr = XmlBlock.OwnerDocument.CreateAttribute("border")
                    newAttr.Value = CStr(border_width_px)
                    xml_aux.Attributes.Append(newAttr)
                End If

                newAttr = XmlBlock.OwnerDocument.CreateAttribute("width")
                newAttr.Value = "100%"
                xml_aux.Attributes.Append(newAttr)

                Return New HtmlReportTableBlock(xml_aux)

            End Function

            ''' <summary>
            ''' Builds a table whose first tr is the header row; data rows follow in the order
            ''' AddRow is called.
            ''' </summary>
            Public Class HtmlReportTableBlock
                Private _tableXmlElement As Xml.XmlElement
                Private _HeaderRow As HtmlReportRowBlock
                Public Sub New(ByVal tableXmlElement As Xml.XmlElement)
                    _tableXmlElement = tableXmlElement
                    ' Creating the header row here makes it the first tr, so AddColumn can still
                    ' add headings after data rows exist; with no columns it stays an empty tr.
                    _HeaderRow = AddRow()
                End Sub

                ''' <summary>
                ''' Appends a tr directly under table, with no tbody, after all rows created so far.
                ''' </summary>
                Public Function AddRow() As HtmlReportRowBlock
                    Dim xml_aux As Xml.XmlElement
                    xml_aux = _tableXmlElement.OwnerDocument.CreateElement("tr")
                    _tableXmlElement.AppendChild(xml_aux)
                    Return New HtmlReportRowBlock(xml_aux)
                End Function


                ''' <summary>
                ''' Wraps one tr; cells are appended left to right in call order.
                ''' </summary>
                Public Class HtmlReportRowBlock
                    Private _rowXmlElement As Xml.XmlElement
                    Public Sub New(ByVal rowXmlElement As Xml.XmlElement)
                        _rowXmlElement = rowXmlElement
                    End Sub

                    Public ReadOnly Property RowXmlElement() As Xml.XmlElement
                        Get
                            Return _rowXmlElement
                        End Get
                    End Property

                    ''' <summary>
                    ''' Appends a td whose style always starts with "vertical-align:top"; the
                    ''' optional parts are then appended with leading semicolons, the same way as in
                    ''' AddText.
                    ''' </summary>
                    Public Function AddCell(Optional ByVal value As String = "",
                                            Optional ByVal textAlign As E_TableColumnAlign = E_TableColumnAlign.none,
                                            Optional ByVal textColor As Drawing.Color = Nothing,
                                            Optional ByVal backColor As Drawing.Color = Nothing,
                                            Optional ByVal borderWidthPx As Integer = 0) As HtmlBlock
                        Dim xml_aux As Xml.XmlElement
                        Dim newAttr As Xml.XmlAttribute
                        Dim StyleContent As String

                        xml_aux = RowXmlElement.OwnerDocument.CreateElement("td")
                        RowXmlElement.AppendChild(xml_aux)
                        If textAlign <> E_TableColumnAlign.none Then
                            HtmlHelper.HtmlElementAddTextAlignAttribute(xml_aux, textAlign)
                        End If

                        newAttr = xml_aux.OwnerDocument.CreateAttribute("style")

                        StyleContent = "vertical-align:top"
                        If borderWidthPx > 0 Then StyleContent &= String.Format(";border-width: {0}px ; border-style:solid", borderWidthPx)
                        If Not IsNothing(textColor) AndAlso Not textColor.ToArgb = 0 Then StyleContent &= ";color:" & HtmlHelper.ConvertToHtmlColor(textColor)
                        If Not IsNothing(backColor) AndAlso Not backColor.ToArgb = 0 Then StyleContent &= ";background-color:" & HtmlHelper.ConvertToHtmlColor(backColor)

                        newAttr.Value = StyleContent
                        ' Unlike AddText, the style attribute is always attached because it is
                        ' never empty.
                        xml_aux.Attributes.Append(newAttr)

                        ' Returning a block lets the caller put further content into the cell,
                        ' such as pictures, formatting or a nested table.
                        Dim newBlock As HtmlBlock = New HtmlBlock(xml_aux)
                        If Not String.IsNullOrEmpty(value) Then
                            ' A non-empty value becomes a span inside the cell via AddText,
                            ' without colors or border of its own.
                            newBlock.AddText(value)
                        End If

                        Return newBlock
                    End Function


                End Class

                ''' <summary>
                ''' Alignment for cells and headings; none means no align attribute is written.
                ''' </summary>
                Public Enum E_TableColumnAlign
                    none
                    left
                    right
                    center
                    justify
                End Enum

                ''' <summary>
                ''' Appends a th to the header row; width_str is used verbatim as a CSS width, so
                ''' "20%" gives the style "width:20%".
                ''' </summary>
                Public Sub AddColumn(ByVal Title As String, ByVal width_str As String, ByVal textAlign As E_TableColumnAlign)
                    Dim xml_aux As Xml.XmlElement
                    Dim newAttr As Xml.XmlAttribute

                    xml_aux = _HeaderRow.RowXmlElement.OwnerDocument.CreateElement("th")
                    _HeaderRow.RowXmlElement.AppendChild(xml_aux)

                    xml_aux.InnerText = Title

                    If Not String.IsNullOrEmpty(width_str) Then
                        newAttr = xml_aux.OwnerDocument.CreateAttribute("style")
                        newAttr.Value = "width:" & width_str
                        xml_aux.Attributes.Append(newAttr)
                    End If

                    HtmlHelper.HtmlElementAddTextAlignAttribute(xml_aux, textAlign)

                End Sub


            End Class

        End Class

    End Class

End Class
