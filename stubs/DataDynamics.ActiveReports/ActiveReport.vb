' Stand-in for the commercial ActiveReports engine (DataDynamics.ActiveReports), not the real one.
' It holds only what this program calls: a layout read from an embedded XML .rpx, data bound by
' field name, one page per group value, and each section written as text lines.
Namespace DataDynamics.ActiveReports

    Public MustInherit Class ActiveReport

        Public Class FetchEventArgs
            Inherits EventArgs
            Public Property EOF As Boolean = True
        End Class

        Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

        Public ReadOnly Property Sections As New SectionCollection
        Public ReadOnly Property Fields As New FieldCollection
        Public ReadOnly Property Document As New Global.DataDynamics.ActiveReports.Document.Document

        ' 1 inch of layout = 16 text columns (a half-width character each)
        Friend Const 桁数_INCH As Integer = 16
        Friend Const 頁行数 As Integer = 44

        Private mlstPageGroup As New List(Of Integer)   'page index -> group number
        Private mintGroupNo As Integer
        Private mintGroupPage As Integer

        ''' Reads the layout: the root's child elements are sections, named by their class
        ''' (GroupHeader, Detail, ...), theirs are controls (Label, TextBox, Line); each attribute
        ''' sets the property of the same name.
        Public Sub LoadLayout(ByVal type As Type, ByVal resourceName As String)
            Dim xmlDoc As New XmlDocument
            Using st As Stream = type.Assembly.GetManifestResourceStream(resourceName)
                If st Is Nothing Then Throw New FileNotFoundException("layout resource not found", resourceName)
                xmlDoc.Load(st)
            End Using
            For Each xmlSec As XmlElement In xmlDoc.DocumentElement.SelectNodes("*")
                Dim objSection As Section = fnc作成(xmlSec)
                objSection.mobjReport = Me
                For Each xmlCtl As XmlElement In xmlSec.SelectNodes("*")
                    objSection.Controls.Add(fnc作成(xmlCtl))
                Next
                Sections.Add(objSection)
            Next
        End Sub

        Private Function fnc作成(ByVal xmlElm As XmlElement) As Object
            Dim objType As Type = GetType(ActiveReport).Assembly.GetType("DataDynamics.ActiveReports." & xmlElm.LocalName)
            If objType Is Nothing Then Throw New XmlException("unknown layout element " & xmlElm.LocalName)
            Dim obj As Object = Activator.CreateInstance(objType)
            For Each xmlAtt As XmlAttribute In xmlElm.Attributes
                Dim objProp = objType.GetProperty(xmlAtt.Name)
                If objProp Is Nothing Then Throw New XmlException("unknown attribute " & xmlAtt.Name & " of " & xmlElm.LocalName)
                If objProp.PropertyType.IsEnum Then
                    objProp.SetValue(obj, [Enum].Parse(objProp.PropertyType, xmlAtt.Value))
                Else
                    objProp.SetValue(obj, Convert.ChangeType(xmlAtt.Value, objProp.PropertyType, Globalization.CultureInfo.InvariantCulture))
                End If
            Next
            Return obj
        End Function

        ''' DataInitialize, then FetchData until EOF. Each record's field values go into the controls
        ''' bound to them; a new group value starts a page when its GroupHeader says NewPage, and
        ''' every page begins with the page header and the current group header.
        Public Sub Run()
            Document.Pages.Clear()
            Document.Bookmarks.Clear()
            mlstPageGroup.Clear()
            mintGroupNo = 0
            RaiseEvent DataInitialize(Me, EventArgs.Empty)
            sub値設定()
            ' Only the first GroupHeader drives grouping here, and fnc行作成 also takes only the
            ' first section of each type, so a second group level is never formed or printed,
            ' whereas ActiveReports nests one group inside another for each GroupHeader and
            ' GroupFooter pair.
            Dim objGroup As GroupHeader = Sections.OfType(Of GroupHeader).FirstOrDefault
            Dim strGroup As String = Nothing
            sub改頁()
            sub印字(Of ReportHeader)()
            Do
                Dim eArgs As New FetchEventArgs
                RaiseEvent FetchData(Me, eArgs)
                If eArgs.EOF Then Exit Do
                sub値設定()
                If objGroup IsNot Nothing AndAlso (mintGroupNo = 0 OrElse Convert.ToString(Fields(objGroup.DataField).Value) <> strGroup) Then
                    If mintGroupNo > 0 Then sub印字(Of GroupFooter)()
                    strGroup = Convert.ToString(Fields(objGroup.DataField).Value)
                    mintGroupNo += 1
                    mintGroupPage = 1
                    If mintGroupNo > 1 AndAlso objGroup.NewPage Then sub改頁()
                    mlstPageGroup(mlstPageGroup.Count - 1) = mintGroupNo
                    sub印字(Of GroupHeader)()
                End If
                sub印字(Of Detail)()
            Loop
            If mintGroupNo > 0 Then sub印字(Of GroupFooter)()
            sub印字(Of ReportFooter)()
            sub頁追加(fnc行作成(Of PageFooter)())
            ' page counts are known only now
            For intP As Integer = 0 To Document.Pages.Count - 1
                Dim intGroup As Integer = mlstPageGroup(intP)
                Dim strGroupCount As String = mlstPageGroup.Where(Function(g) g = intGroup).Count.ToString
                Dim lstLines As List(Of String) = Document.Pages(intP)
                For intL As Integer = 0 To lstLines.Count - 1
                    lstLines(intL) = lstLines(intL).Replace(ChrW(&HE000), strGroupCount).Replace(ChrW(&HE001), Document.Pages.Count.ToString)
                Next
            Next
        End Sub

        Private Sub sub値設定()
            For Each objSection As Section In Sections
                For Each objControl As ARControl In objSection.Controls
                    If Fields.ContainsKey(objControl.DataField) Then objControl.mstrText = Convert.ToString(Fields(objControl.DataField).Value)
                Next
            Next
        End Sub

        Private Sub sub印字(Of T As Section)()
            Dim lstLines As List(Of String) = fnc行作成(Of T)()
            ' The page length is the fixed line count 頁行数, not the paper size and margins that
            ' ActiveReports takes from the report's page settings.
            If Document.Pages.Last.Count + lstLines.Count > 頁行数 AndAlso lstLines.Count > 0 Then
                Dim blnRepeat As Boolean = mintGroupNo > 0 AndAlso GetType(T) IsNot GetType(GroupHeader)
                If blnRepeat Then mintGroupPage += 1
                sub改頁()
                If blnRepeat Then sub頁追加(fnc行作成(Of GroupHeader)())
            End If
            sub頁追加(lstLines)
        End Sub

        Private Sub sub改頁()
            If Document.Pages.Count > 0 Then sub頁追加(fnc行作成(Of PageFooter)())
            Document.Pages.Add(New List(Of String))
            mlstPageGroup.Add(mintGroupNo)
            sub頁追加(fnc行作成(Of PageHeader)())
        End Sub

        Private Sub sub頁追加(ByVal lstLines As List(Of String))
            Document.Pages.Last.AddRange(lstLines)
        End Sub

        ''' Raises the section's Format, then makes one line per distinct Top of its visible
        ''' controls, each text starting at its Left column (a space after a longer one).
        Private Function fnc行作成(Of T As Section)() As List(Of String)
            Dim lstLines As New List(Of String)
            Dim objSection As Section = Sections.OfType(Of T).FirstOrDefault
            If objSection Is Nothing Then Return lstLines
            For Each objBox As TextBox In objSection.Controls.OfType(Of TextBox)
                Dim blnGroup As Boolean = objBox.SummaryRunning = SummaryRunning.Group
                If objBox.DataField = "PageNumber" Then objBox.mstrText = If(blnGroup, mintGroupPage, Document.Pages.Count).ToString
                If objBox.DataField = "PageCount" Then objBox.mstrText = If(blnGroup, ChrW(&HE000), ChrW(&HE001))
            Next
            objSection.subFormat()
            Dim lstShown = objSection.Controls.Where(Function(c) c.Visible)
            For Each sngTop As Single In lstShown.Select(Function(c) c.Top).Distinct.OrderBy(Function(s) s)
                Dim sb As New StringBuilder
                Dim intWidth As Integer = 0
                For Each objControl As ARControl In lstShown.Where(Function(c) c.Top = sngTop).OrderBy(Function(c) c.Left)
                    Dim strText As String = objControl.fnc表示文字()
                    If strText = "" Then Continue For
                    Dim intCol As Integer = CInt(objControl.Left * 桁数_INCH)
                    If intWidth > 0 AndAlso intCol <= intWidth Then intCol = intWidth + 1
                    sb.Append(" "c, intCol - intWidth).Append(strText)
                    intWidth = intCol + fnc幅(strText)
                Next
                If sb.Length > 0 Then lstLines.Add(sb.ToString)
            Next
            Return lstLines
        End Function

        ''' Columns of a text: 2 for a full-width character, 1 for ASCII and half-width kana.
        Private Shared Function fnc幅(ByVal strText As String) As Integer
            Return strText.Sum(Function(c) If(AscW(c) >= &H1100 AndAlso Not (AscW(c) >= &HFF61 AndAlso AscW(c) <= &HFF9F), 2, 1))
        End Function

    End Class

    Public Class Field
        Public Property Value As Object
    End Class

    Public Class FieldCollection
        Inherits Dictionary(Of String, Field)
        Public Overloads Sub Add(ByVal name As String)
            MyBase.Add(name, New Field)
        End Sub
    End Class

    Public Class SectionCollection
        Inherits List(Of Section)
        ''' Nothing when the layout has no section of that name.
        Default Public Overloads ReadOnly Property Item(ByVal name As String) As Section
            Get
                Return Me.FirstOrDefault(Function(s) s.Name = name)
            End Get
        End Property
    End Class

    Public Class Section
        Public Property Name As String = ""
        Public ReadOnly Property Controls As New List(Of ARControl)
        Public Property BackColor As Color
        Public Event Format(ByVal sender As Object, ByVal e As EventArgs)
        Friend mobjReport As ActiveReport

        Public Sub AddBookmark(ByVal text As String)
            mobjReport.Document.Bookmarks.Add(text)
        End Sub

        Friend Sub subFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class ReportHeader
        Inherits Section
    End Class
    Public Class PageHeader
        Inherits Section
    End Class
    Public Class GroupHeader
        Inherits Section
        Public Property DataField As String = ""
        Public Property NewPage As Boolean
    End Class
    Public Class Detail
        Inherits Section
    End Class
    Public Class GroupFooter
        Inherits Section
    End Class
    Public Class PageFooter
        Inherits Section
    End Class
    Public Class ReportFooter
        Inherits Section
    End Class

    Public Enum SummaryRunning
        None
        Group
        All
    End Enum

    Public Class ARControl
        Public Property Name As String = ""
        Public Property Left As Single
        Public Property Top As Single
        Public Property Visible As Boolean = True
        Public Property DataField As String = ""
        Friend mstrText As String = ""

        Friend Overridable Function fnc表示文字() As String
            Return mstrText
        End Function
    End Class

    Public Class Label
        Inherits ARControl
        Public Property Text As String
            Get
                Return mstrText
            End Get
            Set(ByVal value As String)
                mstrText = value
            End Set
        End Property
    End Class

    ''' A TextBox bound to "PageNumber" or "PageCount" shows the page number or the number of
    ''' pages, of its group when SummaryRunning is Group, else of the whole report.
    Public Class TextBox
        Inherits ARControl
        Public Property SummaryRunning As SummaryRunning
        Public Property Text As String
            Get
                Return mstrText
            End Get
            Set(ByVal value As String)
                mstrText = value
            End Set
        End Property
    End Class

    Public Class Line
        Inherits ARControl
        Public Property Width As Single
        Friend Overrides Function fnc表示文字() As String
            Return New String("-"c, CInt(Width * ActiveReport.桁数_INCH))
        End Function
    End Class

    ''' Preview: the document's pages as read-only text.
    Public Class Viewer
        Inherits System.Windows.Forms.TextBox
        Private mobjDocument As Global.DataDynamics.ActiveReports.Document.Document

        Public Sub New()
            Multiline = True
            Me.ReadOnly = True
            WordWrap = False
            ScrollBars = System.Windows.Forms.ScrollBars.Both
            Font = New Font("IPAGothic", 9)   '半角1・全角2桁の等幅（無ければ既定の書体）
        End Sub

        Public Property Document As Global.DataDynamics.ActiveReports.Document.Document
            Get
                Return mobjDocument
            End Get
            Set(ByVal value As Global.DataDynamics.ActiveReports.Document.Document)
                mobjDocument = value
                Text = If(value Is Nothing, "", value.fnc全文())
            End Set
        End Property
    End Class

End Namespace
