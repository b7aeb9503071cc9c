' Stand-in for the commercial ActiveReports engine (DataDynamics.ActiveReports): only what SK3005 calls.
' A report loads its layout (this stand-in's own plain XML, sizes in inches) from an embedded resource and
' Run lays the sections out into a Document of pages: group breaks on each GroupHeader's DataField, controls
' bound by DataField, SubTotal sums, NewPage="Before", Repeat="True" headers, PageNumber/PageCount boxes.
Namespace DataDynamics.ActiveReports

    Public Class Field
        Public Value As Object
    End Class

    Public Class FieldCollection
        Inherits Dictionary(Of String, Field)
        Public Sub New()
            MyBase.New(StringComparer.OrdinalIgnoreCase)
        End Sub
        Public Overloads Sub Add(ByVal strName As String)
            Me(strName) = New Field
        End Sub
    End Class

    ''' <summary>Label, TextBox and Line. SummaryType: SubTotal (sum of DataField over the group of its footer), PageNumber, PageCount.</summary>
    Public MustInherit Class ARControl
        Public Name As String
        Public Text As String = ""
        Public Visible As Boolean = True
        Public DataField As String = ""
        Public SummaryType As String = ""
        Public Left, Top, Width, Height As Single
        Public FontSize As Single = 8
        Public Bold As Boolean
        Public Align As String = "Left"
        Friend Sum As Decimal
        Friend Seen As Boolean
    End Class
    Public Class Label : Inherits ARControl : End Class
    Public Class TextBox : Inherits ARControl : End Class
    ''' <summary>A line from (Left, Top) to (Left + Width, Top + Height).</summary>
    Public Class Line : Inherits ARControl : End Class

    Public MustInherit Class Section
        Public Name As String
        Public Visible As Boolean = True
        Public BackColor As Color
        Public Height As Single
        Public DataField As String = ""
        Public NewPage As String = ""
        Public Repeat As Boolean
        Public Controls As New List(Of ARControl)
        Friend Bookmark As String
        Public Event Format As EventHandler
        Public Event BeforePrint As EventHandler
        Public Event AfterPrint As EventHandler
        Friend Sub Raise(ByVal intKind As Integer)
            Select Case intKind
                Case 0 : RaiseEvent Format(Me, EventArgs.Empty)
                Case 1 : RaiseEvent BeforePrint(Me, EventArgs.Empty)
                Case 2 : RaiseEvent AfterPrint(Me, EventArgs.Empty)
            End Select
        End Sub
    End Class
    Public Class ReportHeader : Inherits Section : End Class
    Public Class PageHeader : Inherits Section : End Class
    Public Class GroupHeader : Inherits Section : End Class
    Public Class GroupFooter : Inherits Section : End Class
    Public Class PageFooter : Inherits Section : End Class
    Public Class ReportFooter : Inherits Section : End Class
    Public Class Detail
        Inherits Section
        ''' <summary>Backslashes nest the levels (PDF outline).</summary>
        Public Sub AddBookmark(ByVal strText As String)
            Bookmark = strText
        End Sub
    End Class

    Public Class ActiveReport
        Public Class FetchEventArgs
            Inherits EventArgs
            Public EOF As Boolean
        End Class

        Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

        Public Fields As New FieldCollection
        Public Document As New Global.DataDynamics.ActiveReports.Document.Document
        Private mlstSec As New List(Of Section)
        Private mlstHead, mlstFoot As List(Of Section)
        Private mlstTotal As New List(Of Global.DataDynamics.ActiveReports.Document.PageItem)
        Private mPage As Global.DataDynamics.ActiveReports.Document.Page
        Private msngY, msngBottom As Single
        Private mintOpen As Integer
        Private mblnTop As Boolean

        ''' <summary>Reads the layout from the resource strName of typ's assembly: Report / sections / controls, element names = class names, attributes = fields.</summary>
        Public Sub LoadLayout(ByVal typ As Type, ByVal strName As String)
            Dim xd As New System.Xml.XmlDocument
            Using st As System.IO.Stream = typ.Assembly.GetManifestResourceStream(strName)
                xd.Load(st)
            End Using
            SetAtts(Document, xd.DocumentElement)
            For Each xs As System.Xml.XmlElement In xd.DocumentElement.SelectNodes("*")
                Dim sec As Section = CType(Activator.CreateInstance(GetType(Section).Assembly.GetType("DataDynamics.ActiveReports." & xs.Name)), Section)
                SetAtts(sec, xs)
                For Each xc As System.Xml.XmlElement In xs.SelectNodes("*")
                    Dim ctl As ARControl = CType(Activator.CreateInstance(GetType(Section).Assembly.GetType("DataDynamics.ActiveReports." & xc.Name)), ARControl)
                    SetAtts(ctl, xc)
                    sec.Controls.Add(ctl)
                Next
                mlstSec.Add(sec)
            Next
        End Sub

        Private Shared Sub SetAtts(ByVal obj As Object, ByVal xe As System.Xml.XmlElement)
            For Each xa As System.Xml.XmlAttribute In xe.Attributes
                Dim fi As System.Reflection.FieldInfo = obj.GetType().GetField(xa.Name)
                If fi.FieldType Is GetType(Color) Then
                    fi.SetValue(obj, Color.FromName(xa.Value))
                Else
                    fi.SetValue(obj, Convert.ChangeType(xa.Value, fi.FieldType, Globalization.CultureInfo.InvariantCulture))
                End If
            Next
        End Sub

        Public Function Sections(ByVal strName As String) As Section
            Return mlstSec.Find(Function(s) s.Name = strName)
        End Function

        Private Function SectionOf(ByVal typ As Type) As Section
            Return mlstSec.Find(Function(s) s.GetType() Is typ)
        End Function

        ''' <summary>Runs the report into Document.Pages.</summary>
        Public Sub Run()
            RaiseEvent DataInitialize(Me, EventArgs.Empty)
            mlstHead = mlstSec.FindAll(Function(s) TypeOf s Is GroupHeader)
            mlstFoot = mlstSec.FindAll(Function(s) TypeOf s Is GroupFooter)
            mlstFoot.Reverse() ' mlstFoot(j) closes mlstHead(j)
            Dim pf As Section = SectionOf(GetType(PageFooter))
            msngBottom = Document.PageHeight - Document.Margin - If(pf Is Nothing, 0, pf.Height)
            Dim strKey(mlstHead.Count) As String
            Dim blnFirst As Boolean = True
            Dim dicLast As Dictionary(Of String, Object) = Nothing
            Dim e As New FetchEventArgs
            NewPage(0)
            PrintSection(SectionOf(GetType(ReportHeader)))
            Do
                e.EOF = True
                RaiseEvent FetchData(Me, e)
                If e.EOF Then Exit Do
                ' 変わった一番外側のグループから下を閉じて開き直す
                Dim intLv As Integer = If(blnFirst, 0, mlstHead.Count)
                For j As Integer = 0 To mlstHead.Count - 1
                    Dim strV As String = CStr(Fields(mlstHead(j).DataField).Value)
                    If strV <> strKey(j) AndAlso j < intLv Then intLv = j
                    strKey(j) = strV
                Next
                If Not blnFirst Then
                    ' 閉じるグループのフッターは前の行の値で
                    Dim dicNow As Dictionary(Of String, Object) = FieldValues()
                    SetFieldValues(dicLast)
                    CloseGroups(intLv)
                    SetFieldValues(dicNow)
                End If
                blnFirst = False
                For j As Integer = intLv To mlstHead.Count - 1
                    If mlstHead(j).NewPage = "Before" AndAlso Not mblnTop Then NewPage(j)
                    PrintSection(mlstHead(j))
                    mintOpen = j + 1
                Next
                For Each sec As Section In mlstSec
                    For Each c As ARControl In sec.Controls
                        Dim decV As Decimal
                        ' This stub adds each parsable value to every SubTotal control in every
                        ' section and clears it whenever that control is printed. ActiveReports
                        ' instead chooses the group and reset point through the control's
                        ' SummaryGroup and SummaryRunning settings.
                        If c.SummaryType = "SubTotal" AndAlso Decimal.TryParse(CStr(Fields(c.DataField).Value), Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, decV) Then
                            c.Sum += decV
                            c.Seen = True
                        End If
                    Next
                Next
                PrintSection(SectionOf(GetType(Detail)))
                dicLast = FieldValues()
            Loop
            If Not blnFirst Then CloseGroups(0)
            PrintSection(SectionOf(GetType(ReportFooter)))
            PrintPageFooter()
            For Each it As Global.DataDynamics.ActiveReports.Document.PageItem In mlstTotal
                it.Text = CStr(Document.Pages.Count)
            Next
        End Sub

        Private Function FieldValues() As Dictionary(Of String, Object)
            Dim dic As New Dictionary(Of String, Object)
            For Each kv As KeyValuePair(Of String, Field) In Fields
                dic(kv.Key) = kv.Value.Value
            Next
            Return dic
        End Function

        Private Sub SetFieldValues(ByVal dic As Dictionary(Of String, Object))
            For Each kv As KeyValuePair(Of String, Object) In dic
                Fields(kv.Key).Value = kv.Value
            Next
        End Sub

        Private Sub CloseGroups(ByVal intLv As Integer)
            For j As Integer = mlstHead.Count - 1 To intLv Step -1
                PrintSection(mlstFoot(j))
                mintOpen = j
            Next
        End Sub

        ''' <summary>Closes the page, starts the next with the page header and the first intRepeat group headers that repeat.</summary>
        Private Sub NewPage(ByVal intRepeat As Integer)
            PrintPageFooter()
            mPage = New Global.DataDynamics.ActiveReports.Document.Page
            Document.Pages.Add(mPage)
            msngY = Document.Margin
            PrintSection(SectionOf(GetType(PageHeader)))
            For j As Integer = 0 To intRepeat - 1
                If mlstHead(j).Repeat Then PrintSection(mlstHead(j))
            Next
            mblnTop = True
        End Sub

        Private Sub PrintPageFooter()
            If mPage Is Nothing Then Exit Sub
            msngY = msngBottom
            PrintSection(SectionOf(GetType(PageFooter)))
        End Sub

        Private Sub PrintSection(ByVal sec As Section)
            If sec Is Nothing Then Exit Sub
            For Each c As ARControl In sec.Controls
                If c.SummaryType = "SubTotal" Then
                    c.Text = If(c.Seen, Format(c.Sum, "#,##0"), " ")
                    c.Sum = 0
                    c.Seen = False
                ElseIf c.DataField <> "" Then
                    c.Text = CStr(Fields(c.DataField).Value)
                End If
            Next
            sec.Raise(0)
            If Not sec.Visible Then Exit Sub
            If Not TypeOf sec Is PageFooter AndAlso msngY + sec.Height > msngBottom Then NewPage(mintOpen)
            sec.Raise(1)
            Dim sngX As Single = Document.Margin
            If Not sec.BackColor.IsEmpty Then
                mPage.Items.Add(New Global.DataDynamics.ActiveReports.Document.PageItem With {.X = sngX, .Y = msngY, .W = Document.PageWidth - 2 * sngX, .H = sec.Height, .Fill = sec.BackColor})
            End If
            For Each c As ARControl In sec.Controls
                If Not c.Visible Then Continue For
                Dim it As New Global.DataDynamics.ActiveReports.Document.PageItem With {.X = sngX + c.Left, .Y = msngY + c.Top, .W = c.Width, .H = c.Height,
                    .Text = c.Text, .FontSize = c.FontSize, .Bold = c.Bold, .Align = c.Align, .Line = TypeOf c Is Line}
                If c.SummaryType = "PageNumber" Then it.Text = CStr(Document.Pages.Count)
                If c.SummaryType = "PageCount" Then mlstTotal.Add(it)
                mPage.Items.Add(it)
            Next
            If sec.Bookmark IsNot Nothing Then mPage.Bookmarks.Add(sec.Bookmark)
            sec.Bookmark = Nothing
            ' Sections here always advance by their fixed Height. There is no CanGrow or CanShrink
            ' as ActiveReports sections have, so longer text is not given extra room.
            msngY += sec.Height
            If sec.Height > 0 AndAlso Not (TypeOf sec Is PageHeader OrElse TypeOf sec Is PageFooter) Then mblnTop = False
            sec.Raise(2)
        End Sub
    End Class

End Namespace
