' Prints a product list grouped by store with ActiveReports, reading its rows from the shared
' table gdtbMain instead of a bound data source. The constructor loads the layout and binds each
' section and control to a field by its position. DataInitialize fills the search-condition area
' of the group header, declares the unbound fields and sets the page-header values once. The
' engine then calls FetchData once per row: it copies the next gdtbMain row into the fields and
' advances a cursor. Detail_Format then shades alternate rows, adds a bookmark and hides repeated
' ranks. The search-condition region turns the print-range form's inputs into a table sorted by
' POSY and places up to ten of its rows onto fixed header labels.
Option Strict Off
Option Explicit On


Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document

''' <summary>
''' Every report section and control used below is looked up from the layout that InitializeReport
''' loads, so the fields are only valid after the constructor has run.
''' </summary>
Public Class RptMT0223_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

    ''' <summary>
    ''' Cursor into gdtbMain for FetchData. It is the index of the next row to copy and also the
    ''' count of rows already copied, which FetchData reports to the progress display.
    ''' </summary>
    Dim mintI As Integer = 0
    ''' <summary>
    ''' Stripe counter that Detail_Format reads and then increments. DataInitialize resets it to 0
    ''' before any row is formatted, so the first detail row gets the shaded colour and this initial
    ''' 1 is never used.
    ''' </summary>
    Dim mintStripe As Integer = 1
    Dim mintGyo As Integer
    Dim mintDataMax As Integer
    ''' <summary>
    ''' This count is taken when the report object is built, because field initializers run inside
    ''' the constructor before InitializeReport. gdtbMain must already hold all its rows by then.
    ''' Rows added afterwards are never fetched, and the progress maximum set in DataInitialize uses
    ''' this same count.
    ''' </summary>
    Dim mintDetailMax As Integer = gdtbMain.Rows.Count
    Dim mintMaxPage As Integer
    Dim mintPage As Integer
    Dim mbln1LinePrint As Boolean
    Dim mintSeq As Integer
    Dim mintTenpo As Integer
    Dim mintInitFlag As Integer
    Dim Row_M As DataRow
    ''' <summary>
    ''' SYUUT of the previously formatted detail row. It starts at 0.
    ''' </summary>
    Dim intbackSyuuT As Integer

    ''' <summary>
    ''' WithEvents lets the Handles clause on Detail_Format attach as soon as InitializeReport
    ''' assigns the Detail section. While these fields are Nothing, no section events are wired.
    ''' </summary>
    Private WithEvents ReportHeader As DataDynamics.ActiveReports.ReportHeader = Nothing
    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader = Nothing
    Private WithEvents GrpHead As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter = Nothing
    Private WithEvents ReportFooter As DataDynamics.ActiveReports.ReportFooter = Nothing

    ''' <summary>
    ''' The control fields below are filled by position from each section's control collection in
    ''' InitializeReport, not by name.
    ''' </summary>
    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    Private Label19 As DataDynamics.ActiveReports.Label
    Private lblTENPOCD As DataDynamics.ActiveReports.Label
    Private lblTENPONM As DataDynamics.ActiveReports.Label
    Private lbl1 As DataDynamics.ActiveReports.Label
    Private lbl2 As DataDynamics.ActiveReports.Label
    Private lbl3 As DataDynamics.ActiveReports.Label
    Private lbl4 As DataDynamics.ActiveReports.Label
    Private lbl5 As DataDynamics.ActiveReports.Label
    Private lbl6 As DataDynamics.ActiveReports.Label
    Private lbl1Kara As DataDynamics.ActiveReports.Label
    Private lbl2Kara As DataDynamics.ActiveReports.Label
    Private lbl4Kara As DataDynamics.ActiveReports.Label
    Private lbl3Kara As DataDynamics.ActiveReports.Label
    Private lbl1From As DataDynamics.ActiveReports.Label
    Private lbl1To As DataDynamics.ActiveReports.Label
    Private lbl2From As DataDynamics.ActiveReports.Label
    Private lbl2To As DataDynamics.ActiveReports.Label
    Private lbl3From As DataDynamics.ActiveReports.Label
    Private lbl4From As DataDynamics.ActiveReports.Label
    Private lbl3To As DataDynamics.ActiveReports.Label
    Private lbl4To As DataDynamics.ActiveReports.Label
    Private lbl5Kara As DataDynamics.ActiveReports.Label
    Private lbl6Kara As DataDynamics.ActiveReports.Label
    Private lbl5From As DataDynamics.ActiveReports.Label
    Private lbl6From As DataDynamics.ActiveReports.Label
    Private lbl5To As DataDynamics.ActiveReports.Label
    Private lbl6To As DataDynamics.ActiveReports.Label
    Private lbl7 As DataDynamics.ActiveReports.Label
    Private lbl8 As DataDynamics.ActiveReports.Label
    Private lbl7Kara As DataDynamics.ActiveReports.Label
    Private lbl8Kara As DataDynamics.ActiveReports.Label
    Private lbl7From As DataDynamics.ActiveReports.Label
    Private lbl8From As DataDynamics.ActiveReports.Label
    Private lbl7To As DataDynamics.ActiveReports.Label
    Private lbl8To As DataDynamics.ActiveReports.Label
    Private lbl9 As DataDynamics.ActiveReports.Label
    Private lbl10 As DataDynamics.ActiveReports.Label
    Private lbl9Kara As DataDynamics.ActiveReports.Label
    Private lbl9From As DataDynamics.ActiveReports.Label
    Private lbl10From As DataDynamics.ActiveReports.Label
    Private lbl9To As DataDynamics.ActiveReports.Label
    Private lbl10To As DataDynamics.ActiveReports.Label
    Private lbl10Kara As DataDynamics.ActiveReports.Label
    Private LineHead As DataDynamics.ActiveReports.Line
    Private lbl12 As DataDynamics.ActiveReports.Label
    Private lbl11 As DataDynamics.ActiveReports.Label
    Private lbl13 As DataDynamics.ActiveReports.Label
    Private lblH03 As DataDynamics.ActiveReports.Label
    Private lblH02 As DataDynamics.ActiveReports.Label
    Private lblH01 As DataDynamics.ActiveReports.Label
    Private lblH05 As DataDynamics.ActiveReports.Label
    Private lblH04 As DataDynamics.ActiveReports.Label
    Private lblH15 As DataDynamics.ActiveReports.Label
    Private lblH14 As DataDynamics.ActiveReports.Label
    Private lblH13 As DataDynamics.ActiveReports.Label
    Private lblH12 As DataDynamics.ActiveReports.Label
    Private lblH11 As DataDynamics.ActiveReports.Label
    Private lblH10 As DataDynamics.ActiveReports.Label
    Private lblH09 As DataDynamics.ActiveReports.Label
    Private lblH08 As DataDynamics.ActiveReports.Label
    Private lblH06 As DataDynamics.ActiveReports.Label
    Private lblH07 As DataDynamics.ActiveReports.Label
    Private lblH16 As DataDynamics.ActiveReports.Label
    Private lblTENPO As DataDynamics.ActiveReports.Label
    Private lblMAKER As DataDynamics.ActiveReports.Label
    Private lblSYOHN As DataDynamics.ActiveReports.Label
    Private lblORDER As DataDynamics.ActiveReports.Label
    Private lblName As DataDynamics.ActiveReports.Label
    Private lblSYOHNNM As DataDynamics.ActiveReports.Label
    Private lblMakerNM As DataDynamics.ActiveReports.Label
    Private lblZAIKO As DataDynamics.ActiveReports.Label
    Private lblSYUU0 As DataDynamics.ActiveReports.Label
    Private lblSYUU1 As DataDynamics.ActiveReports.Label
    Private lblSYUU2 As DataDynamics.ActiveReports.Label
    Private lblSYUU3 As DataDynamics.ActiveReports.Label
    Private lblSYUU4 As DataDynamics.ActiveReports.Label
    Private lblSYUUT As DataDynamics.ActiveReports.Label
    Private lblUKIN As DataDynamics.ActiveReports.Label
    Private lblBUNRI As DataDynamics.ActiveReports.Label
    Private lblBUMON As DataDynamics.ActiveReports.Label
    Private lblYEAR As DataDynamics.ActiveReports.Label

    ''' <summary>
    ''' Layout loading and control lookup run in the constructor, so every field is set before the
    ''' engine raises DataInitialize.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeReport()
    End Sub

    ''' <summary>
    ''' Loads the report layout from the resource stored with this type, then fetches each section
    ''' by name and each control by its index within its section. With Option Strict Off, the
    ''' returned objects are cast implicitly. An index that points at a control of a different kind
    ''' therefore fails at run time with an invalid cast.
    ''' </summary>
    Public Sub InitializeReport()

        '帳票レイアウトを設定
        LoadLayout(Me.GetType, "MT0223.RptMT0223_Out.rpx")

        ' These names must match the section names in the layout resource exactly, because every
        ' later Controls lookup goes through these section fields.
        Me.ReportHeader = Me.Sections("ReportHeader")
        Me.PageHeader = Me.Sections("PageHeader")
        ' GrpHead holds the 76 controls bound below: the condition area, the page-number boxes and
        ' the column headings. Detail holds the eighteen per-row labels.
        Me.GrpHead = Me.Sections("GrpHead")
        Me.Detail = Me.Sections("Detail")
        Me.GroupFooter1 = Me.Sections("GroupFooter1")
        Me.PageFooter = Me.Sections("PageFooter")
        Me.ReportFooter = Me.Sections("ReportFooter")

        ' Each index is the control's position in the group header's control collection as stored
        ' in the layout. Adding, deleting or reordering controls in the layout shifts these
        ' positions, and every later assignment would then bind a different control.
        Me.txtHead = Me.GrpHead.Controls(0)
        Me.lblDATE = Me.GrpHead.Controls.Item(1)
        Me.Label1 = Me.GrpHead.Controls.Item(2)
        Me.Label3 = Me.GrpHead.Controls.Item(3)
        Me.Label4 = Me.GrpHead.Controls.Item(4)
        Me.txtPGMID = Me.GrpHead.Controls.Item(5)
        Me.txtVer = Me.GrpHead.Controls.Item(6)
        Me.txtSEQ = Me.GrpHead.Controls.Item(7)
        Me.txtPage = Me.GrpHead.Controls.Item(8)
        Me.txtTotalPage = Me.GrpHead.Controls.Item(9)
        Me.Label5 = Me.GrpHead.Controls.Item(10)
        Me.Label6 = Me.GrpHead.Controls.Item(11)
        Me.Line1 = Me.GrpHead.Controls.Item(12)
        Me.Label19 = Me.GrpHead.Controls.Item(13)
        Me.lblTENPOCD = Me.GrpHead.Controls.Item(14)
        Me.lblTENPONM = Me.GrpHead.Controls.Item(15)
        Me.lbl1 = Me.GrpHead.Controls.Item(16)
        Me.lbl2 = Me.GrpHead.Controls.Item(17)
        Me.lbl3 = Me.GrpHead.Controls.Item(18)
        Me.lbl4 = Me.GrpHead.Controls.Item(19)
        Me.lbl5 = Me.GrpHead.Controls.Item(20)
        Me.lbl6 = Me.GrpHead.Controls.Item(21)
        Me.lbl1Kara = Me.GrpHead.Controls.Item(22)
        Me.lbl2Kara = Me.GrpHead.Controls.Item(23)
        Me.lbl4Kara = Me.GrpHead.Controls.Item(24)
        Me.lbl3Kara = Me.GrpHead.Controls.Item(25)
        Me.lbl1From = Me.GrpHead.Controls.Item(26)
        Me.lbl1To = Me.GrpHead.Controls.Item(27)
        Me.lbl2From = Me.GrpHead.Controls.Item(28)
        Me.lbl2To = Me.GrpHead.Controls.Item(29)
        Me.lbl3From = Me.GrpHead.Controls.Item(30)
        Me.lbl4From = Me.GrpHead.Controls.Item(31)
        Me.lbl3To = Me.GrpHead.Controls.Item(32)
        Me.lbl4To = Me.GrpHead.Controls.Item(33)
        Me.lbl5Kara = Me.GrpHead.Controls.Item(34)
        Me.lbl6Kara = Me.GrpHead.Controls.Item(35)
        Me.lbl5From = Me.GrpHead.Controls.Item(36)
        Me.lbl6From = Me.GrpHead.Controls.Item(37)
        Me.lbl5To = Me.GrpHead.Controls.Item(38)
        Me.lbl6To = Me.GrpHead.Controls.Item(39)
        Me.lbl7 = Me.GrpHead.Controls.Item(40)
        Me.lbl8 = Me.GrpHead.Controls.Item(41)
        Me.lbl7Kara = Me.GrpHead.Controls.Item(42)
        Me.lbl8Kara = Me.GrpHead.Controls.Item(43)
        Me.lbl7From = Me.GrpHead.Controls.Item(44)
        Me.lbl8From = Me.GrpHead.Controls.Item(45)
        Me.lbl7To = Me.GrpHead.Controls.Item(46)
        Me.lbl8To = Me.GrpHead.Controls.Item(47)
        Me.lbl9 = Me.GrpHead.Controls.Item(48)
        Me.lbl10 = Me.GrpHead.Controls.Item(49)
        Me.lbl9Kara = Me.GrpHead.Controls.Item(50)
        Me.lbl9From = Me.GrpHead.Controls.Item(51)
        Me.lbl10From = Me.GrpHead.Controls.Item(52)
        Me.lbl9To = Me.GrpHead.Controls.Item(53)
        Me.lbl10To = Me.GrpHead.Controls.Item(54)
        Me.lbl10Kara = Me.GrpHead.Controls.Item(55)
        Me.LineHead = Me.GrpHead.Controls.Item(56)
        Me.lbl12 = Me.GrpHead.Controls.Item(57)
        Me.lbl11 = Me.GrpHead.Controls.Item(58)
        Me.lbl13 = Me.GrpHead.Controls.Item(59)


        ' The layout stores these sixteen heading labels in a different order from their names:
        ' lblH03 sits at position 60 and lblH01 at 62. Only the position decides which label each
        ' field receives.
        Me.lblH03 = Me.GrpHead.Controls.Item(60)
        Me.lblH02 = Me.GrpHead.Controls.Item(61)
        Me.lblH01 = Me.GrpHead.Controls.Item(62)
        Me.lblH05 = Me.GrpHead.Controls.Item(63)
        Me.lblH04 = Me.GrpHead.Controls.Item(64)
        Me.lblH15 = Me.GrpHead.Controls.Item(65)
        Me.lblH14 = Me.GrpHead.Controls.Item(66)
        Me.lblH13 = Me.GrpHead.Controls.Item(67)
        Me.lblH12 = Me.GrpHead.Controls.Item(68)
        Me.lblH11 = Me.GrpHead.Controls.Item(69)
        Me.lblH10 = Me.GrpHead.Controls.Item(70)
        Me.lblH09 = Me.GrpHead.Controls.Item(71)
        Me.lblH08 = Me.GrpHead.Controls.Item(72)
        Me.lblH06 = Me.GrpHead.Controls.Item(73)
        Me.lblH07 = Me.GrpHead.Controls.Item(74)
        Me.lblH16 = Me.GrpHead.Controls.Item(75)

        ' Detail_Format reads lblSYOHN, lblSYOHNNM, lblORDER and lblSYUUT back through these
        ' references, and also lblTENPOCD and lblTENPONM from the group header. Each of these must
        ' point at the control that displays that value.
        Me.lblTENPO = Me.Detail.Controls.Item(0)
        Me.lblMAKER = Me.Detail.Controls.Item(1)
        Me.lblSYOHN = Me.Detail.Controls.Item(2)
        Me.lblORDER = Me.Detail.Controls.Item(3)
        Me.lblName = Me.Detail.Controls.Item(4)
        Me.lblSYOHNNM = Me.Detail.Controls.Item(5)
        Me.lblMakerNM = Me.Detail.Controls.Item(6)
        Me.lblZAIKO = Me.Detail.Controls.Item(7)
        Me.lblSYUU0 = Me.Detail.Controls.Item(8)
        Me.lblSYUU1 = Me.Detail.Controls.Item(9)
        Me.lblSYUU2 = Me.Detail.Controls.Item(10)
        Me.lblSYUU3 = Me.Detail.Controls.Item(11)
        Me.lblSYUU4 = Me.Detail.Controls.Item(12)
        Me.lblSYUUT = Me.Detail.Controls.Item(13)
        Me.lblUKIN = Me.Detail.Controls.Item(14)
        Me.lblBUNRI = Me.Detail.Controls.Item(15)
        Me.lblBUMON = Me.Detail.Controls.Item(16)
        Me.lblYEAR = Me.Detail.Controls.Item(17)

    End Sub

    ''' <summary>
    ''' Runs once before the first FetchData. It adjusts the page-number controls, builds the
    ''' condition header, declares every unbound field that FetchData writes, and sets the values
    ''' that are the same on every page.
    ''' </summary>
    Private Sub RptMT0223_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DataInitialize

        ' When gintIniTotalPage is 1, the page number and its label are hidden, Label6 moves to a
        ' fixed left position in inches, and txtTotalPage switches to a running summary over the
        ' whole report. Any other value keeps the layout's own settings.
        If gintIniTotalPage = 1 Then
            Me.Label6.Left = 9.66F
            Me.txtTotalPage.SummaryRunning = DataDynamics.ActiveReports.SummaryRunning.All
            Me.txtPage.Visible = False
            Me.Label5.Visible = False
        End If

        '検索条件の設定
        sub検索条件設定処理()

        ' These unbound fields exist only because they are added here. Fields is indexed by name,
        ' so every name that FetchData or the lines below assign must appear in this list with the
        ' same spelling.
        Me.Fields.Add("PGMID")
        Me.Fields.Add("VER")
        Me.Fields.Add("SEQ")
        Me.Fields.Add("HDATE")
        Me.Fields.Add("TITLE")
        Me.Fields.Add("TENPOCD")
        Me.Fields.Add("TENPONM")
        Me.Fields.Add("TCD")
        Me.Fields.Add("TNM")
        Me.Fields.Add("ORDER")
        Me.Fields.Add("SYOHN")
        Me.Fields.Add("SYOHNNM")
        Me.Fields.Add("MAKER")
        Me.Fields.Add("MAKERNM")
        Me.Fields.Add("BUNRI")
        Me.Fields.Add("BUMON")
        Me.Fields.Add("UKIN")
        Me.Fields.Add("SYUUT")
        Me.Fields.Add("SYUU4")
        Me.Fields.Add("SYUU3")
        Me.Fields.Add("SYUU2")
        Me.Fields.Add("SYUU1")
        Me.Fields.Add("SYUU0")
        Me.Fields.Add("ZAIKO")
        Me.Fields.Add("YEAR")

        'ページヘッダー項目の設定
        mintStripe = 0
        ' These counters start from zero here together with mintStripe above. mintStripe at 0
        ' makes Detail_Format shade the first detail row.
        mintPage = 0
        mintGyo = 0
        mbln1LinePrint = True

        ' The page-header values are set once here and FetchData never changes them. Every page
        ' therefore shows the same title, program ID, version, sequence and print timestamp.
        Me.Fields("TITLE").Value = gHeaderTitle
        Me.Fields("PGMID").Value = gstrPGMID
        Me.Fields("VER").Value = gstrVER
        ' The pattern prints the sequence without separators and always keeps at least one digit,
        ' so a zero sequence shows as "0".
        Me.Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        ' Now is read only once, so every page shows the same print time however long rendering
        ' takes. The Japanese text around the date and time letters is not a format code and is
        ' copied into the result unchanged.
        Me.Fields("HDATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")

        ' Slot 0 of the shared progress array receives the total row count, and FetchData writes
        ' the running count into slot 1 after each row. For example, with 250 rows slot 0 holds
        ' 250 and slot 1 climbs from 1 to 250.
        gcntFP.mcntFPintPbar(0) = mintDetailMax

    End Sub

    ''' <summary>
    ''' The engine calls this for each detail row until it sets EOF to True. Each call reads
    ''' gdtbMain at mintI, writes every per-row field and then advances mintI, so rows print in the
    ''' table's own order; nothing is sorted here.
    ''' </summary>
    Private Sub RptMT0223_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles Me.FetchData


        Dim intTenpo As Integer                 '店舗ＣＤ
        Dim lngSyohn As Long                    '商品ラベル
        Dim Row_Data As DataRow

        '終了判定（全データ終了たら、データイベントの終了）
        If mintI > mintDetailMax - 1 Then
            ' The end test amounts to mintI >= row count. With 3 rows, calls with mintI 0, 1 and 2
            ' fetch data, and the fourth call sees 3 > 2 and ends. With an empty table the first
            ' call ends at once and no detail rows print.
            eArgs.EOF = True
            Exit Sub
        End If

        Row_Data = gdtbMain.Rows(mintI)
        ' CInt and CLng need TENPO and SYOHN to hold numeric values. A DBNull or non-numeric value
        ' raises an InvalidCastException out of the event.
        intTenpo = CInt(Row_Data("TENPO"))
        lngSyohn = CLng(Row_Data("SYOHN"))

        ' Store code 99999 gets the literal store-total text in both name fields instead of a
        ' lookup, and the store-code label in the group header is hidden. Any other code looks the
        ' name up and shows the label again. The label's visibility therefore always follows the
        ' most recently fetched row.
        If intTenpo = 99999 Then

            ' TENPOCD/TENPONM and TCD/TNM receive identical values in both branches.
            Me.Fields("TENPOCD").Value = Format(Row_Data("TENPO"), "####0")
            Me.Fields("TENPONM").Value = "店舗合計"
            Me.Fields("TCD").Value = Format(Row_Data("TENPO"), "####0")
            Me.Fields("TNM").Value = "店舗合計"
            Me.lblTENPOCD.Visible = False

        Else

            Me.Fields("TENPOCD").Value = Format(Row_Data("TENPO"), "####0")
            ' fncTenpo_Nm_Get is called once for each of the two name fields, with the same store
            ' code both times.
            Me.Fields("TENPONM").Value = fncTenpo_Nm_Get(CInt(Row_Data("TENPO")))
            Me.Fields("TCD").Value = Format(Row_Data("TENPO"), "####0")
            Me.Fields("TNM").Value = fncTenpo_Nm_Get(CInt(Row_Data("TENPO")))
            Me.lblTENPOCD.Visible = True

        End If

        ' ORDER is formatted without separators, so rank 1 becomes exactly the string "1" that
        ' Detail_Format compares against.
        Me.Fields("ORDER").Value = Format(Row_Data("ORDER"), "####0")

        ' The maker, name, category, department and price columns are read from Row_Data after
        ' this call. Keep them below it so they take whatever it leaves in the row.
        gSubSyohn_Get(intTenpo, lngSyohn, Row_Data)
        ' "####0" prints the code with no grouping and at least one digit: 12345 prints as "12345"
        ' and 0 prints as "0".
        Me.Fields("MAKER").Value = Format(Row_Data("MAKER"), "####0")
        ' The maker name is looked up from the MAKER value as converted by CInt, so MAKER must
        ' hold a value CInt accepts once gSubSyohn_Get has returned.
        Me.Fields("MAKERNM").Value = fncMaker_Nm_Get(CInt(Row_Data("MAKER")))
        Me.Fields("SYOHN").Value = Format(Row_Data("SYOHN"), "####0")
        ' NAME is copied unformatted. Detail_Format trims the text of lblSYOHNNM when it builds
        ' the bookmark.
        Me.Fields("SYOHNNM").Value = Row_Data("NAME")
        Me.Fields("BUNRI").Value = Format(Row_Data("BUNRI"), "####0")
        Me.Fields("BUMON").Value = Format(Row_Data("BUMON"), "####0")
        ' "##,##0" groups thousands with the culture's separator and keeps at least one digit.
        ' Under a culture that uses commas, 1234567 prints as "1,234,567" and 0 prints as "0".
        Me.Fields("UKIN").Value = Format(Row_Data("UKIN"), "##,##0")

        ' SYUUT is formatted with grouping here, and Detail_Format later converts lblSYUUT.Text
        ' back to an integer with CInt to compare totals. The formatted text must therefore stay
        ' convertible by CInt.
        Me.Fields("SYUUT").Value = Format(Row_Data("SYUUT"), "##,##0")
        Me.Fields("SYUU4").Value = Format(Row_Data("SYUU4"), "##,##0")
        Me.Fields("SYUU3").Value = Format(Row_Data("SYUU3"), "##,##0")
        Me.Fields("SYUU2").Value = Format(Row_Data("SYUU2"), "##,##0")
        Me.Fields("SYUU1").Value = Format(Row_Data("SYUU1"), "##,##0")
        Me.Fields("SYUU0").Value = Format(Row_Data("SYUU0"), "##,##0")
        Me.Fields("ZAIKO").Value = Format(Row_Data("ZAIKO"), "##,##0")
        Me.Fields("YEAR").Value = Format(Row_Data("YEAR"), "##,##0")

        ' mintI advances only after every field has been written, so the progress value counts
        ' rows already copied. With 250 rows it reaches 250 on the last fetch.
        mintI = mintI + 1
        gcntFP.mcntFPintPbar(1) = mintI
        gcntFP.cntsubFP_Disp(6)  '更新件数

        ' Setting EOF to False tells the engine that the fields now hold a row to print.
        eArgs.EOF = False


    End Sub

    ''' <summary>
    ''' Runs once per detail row, after FetchData has filled the fields, and reads the controls'
    ''' texts rather than Fields. In the bookmark, the backslash separates a store level from a
    ''' product level, so products nest under their store. For store 12 named A and product 345
    ''' named B, the entry reads "(店舗:12)A\(商品:345)B".
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As EventArgs) Handles Detail.Format

        'ブックマークの作成

        Me.Detail.AddBookmark("(店舗:" & Me.lblTENPOCD.Text & ")" & Me.lblTENPONM.Text & "\(商品:" & Me.lblSYOHN.Text & ")" & Me.lblSYOHNNM.Text.Trim)

        ' Rows alternate on the stripe counter: even values get Gainsboro, odd rows the
        ' default, empty Color.
        If mintStripe Mod 2 = 0 Then
            ' Both branches set BackColor every time because the same Detail section formats every
            ' row. Without the Else, a row after a shaded one would keep the shading. mintStripe 0
            ' shades the first row, 1 leaves the second plain, and 2 shades the third.
            Me.Detail.BackColor = Color.Gainsboro
        Else
            Me.Detail.BackColor = Color.Empty
        End If

        ' The rank is printed only when SYUUT differs from the previous row's total, so tied
        ' totals show one rank. Rank 1 starts a store's ranking and is always printed.
        If intbackSyuuT = CInt(Me.lblSYUUT.Text) AndAlso Me.lblORDER.Text <> "1" Then
            ' Example: totals 500, 300, 300 and 200 with ranks 1, 2, 2 and 4. The third row
            ' matches the previous 300 and its rank text is "2", so its rank is hidden; the fourth
            ' row's total differs, so 4 shows. Visible is set in both branches for the same reason
            ' as BackColor.
            Me.lblORDER.Visible = False
        Else
            Me.lblORDER.Visible = True
        End If

        ' The remembered total is updated after the comparison on every row, whether its rank was
        ' hidden or not. A new store's first row still prints its rank, even when its total equals
        ' the previous store's last row, because its rank text is "1". Since intbackSyuuT starts
        ' at 0, a first row with total 0 and a rank other than "1" has its rank hidden.
        intbackSyuuT = CInt(Me.lblSYUUT.Text)
        mintStripe = mintStripe + 1

    End Sub

#Region "検索条件設定値"
    ''' <summary>
    ''' Builds the search-condition part of the group header. The inputs are first collected into a
    ''' table and sorted by POSY, so the printed order follows the configured positions rather than
    ''' the fixed loop order. The rows are then placed onto label slots 1 to 10. Finally, the three
    ''' option labels and the sixteen column headings are filled from shared arrays.
    ''' </summary>
    Private Sub sub検索条件設定処理()

        Dim intJ As Integer

        'タイトル格納テーブル作成用
        Dim dtbTitle As DataTable = New DataTable()

        ' This is the sort expression for the DataView. POSY is an Integer column, so the sort is
        ' numeric: 2 comes before 10.
        Dim strOrderby As String        '検索条件設定テーブルの表示順（POSY）
        Dim intMax As Integer

        '表示順設定
        strOrderby = " POSY "

        '検索条件設定用のテーブル作成
        subdtbTitle_New_Set(dtbTitle)

        'テーブルに値を格納
        intMax = -1
        ' intMax is passed ByRef starting at -1, and Sub検索条件格納 raises it once for each row it
        ' adds. It ends as the index of the last row: 4 rows give 3, and no rows leave it at -1.
        Sub検索条件格納(dtbTitle, intMax)

        '値格納後、 指定した順番で再表示
        Dim dtlTitle As DataView = dtbTitle.DefaultView
        ' Clone copies the columns and their default values but none of the rows.
        Dim dtbSorted As DataTable = dtbTitle.Clone()

        'ソートをかける
        dtlTitle.Sort = strOrderby

        '更に１行ずつimportする事で、無事ソート可能に
        For Each dtlrow As DataRowView In dtlTitle
            ' Sorting a DataView changes only the view's order; dtbTitle.Rows keeps insertion
            ' order. Sub検索条件設定 reads Rows(i) by position, so the rows are imported one at a time
            ' into the clone to make their physical order match POSY.
            dtbSorted.ImportRow(dtlrow.Row)
        Next

        ' Clearing empties only the unsorted table. The sorted copy holds its own imported rows,
        ' and the variable then switches to it. The row count, and so intMax, stays the same.
        dtbTitle.Clear()
        dtbTitle = dtbSorted

        ' Only rows 0 to 9 of the sorted table reach a label.
        Sub検索条件設定(dtbTitle, intMax)

        '後処理
        dtbTitle = Nothing

        ' intJ is reused here as an index into gudtラジオボックス項目Data. The order 2, 1, 3 fills lbl11,
        ' lbl12 and lbl13, so entry 2 goes to lbl11 and entry 1 to lbl12.
        intJ = 2

        ' The label is shown only when its entry's flag is 1. Its text is the group name, two
        ' spaces, then the choice name selected by gintRbn2_Type; type 3, for example, gives
        ' mstrGbxNm, two spaces and mstrchkNm3. A type outside 1 to 8 leaves the label visible
        ' with its text from the layout.
        If gudtラジオボックス項目Data(intJ).mintFlag = 1 Then
            Me.lbl11.Visible = True
            Select Case gintRbn2_Type
                Case 1
                    lbl11.Text = gudtラジオボックス項目Data(intJ).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intJ).mstrchkNm1
                Case 2
                    lbl11.Text = gudtラジオボックス項目Data(intJ).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intJ).mstrchkNm2
                Case 3
                    lbl11.Text = gudtラジオボックス項目Data(intJ).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intJ).mstrchkNm3
                Case 4
                    lbl11.Text = gudtラジオボックス項目Data(intJ).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intJ).mstrchkNm4
                Case 5
                    lbl11.Text = gudtラジオボックス項目Data(intJ).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intJ).mstrchkNm5
                Case 6
                    lbl11.Text = gudtラジオボックス項目Data(intJ).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intJ).mstrchkNm6
                Case 7
                    lbl11.Text = gudtラジオボックス項目Data(intJ).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intJ).mstrchkNm7
                Case 8
                    lbl11.Text = gudtラジオボックス項目Data(intJ).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intJ).mstrchkNm8
            End Select
        End If

        intJ = 1
        ' Same pattern for entry 1, with gintRbn1_Type choosing the name shown in lbl12.
        If gudtラジオボックス項目Data(intJ).mintFlag = 1 Then
            Me.lbl12.Visible = True
            Select Case gintRbn1_Type
                Case 1
                    lbl12.Text = gudtラジオボックス項目Data(intJ).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intJ).mstrchkNm1
                Case 2
                    lbl12.Text = gudtラジオボックス項目Data(intJ).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intJ).mstrchkNm2
                Case 3
                    lbl12.Text = gudtラジオボックス項目Data(intJ).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intJ).mstrchkNm3
                Case 4
                    lbl12.Text = gudtラジオボックス項目Data(intJ).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intJ).mstrchkNm4
                Case 5
                    lbl12.Text = gudtラジオボックス項目Data(intJ).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intJ).mstrchkNm5
                Case 6
                    lbl12.Text = gudtラジオボックス項目Data(intJ).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intJ).mstrchkNm6
                Case 7
                    lbl12.Text = gudtラジオボックス項目Data(intJ).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intJ).mstrchkNm7
                Case 8
                    lbl12.Text = gudtラジオボックス項目Data(intJ).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intJ).mstrchkNm8
            End Select
        End If


        intJ = 3
        ' Same pattern for entry 3, with gintRbn3_Type choosing the name shown in lbl13.
        If gudtラジオボックス項目Data(intJ).mintFlag = 1 Then
            Me.lbl13.Visible = True
            Select Case gintRbn3_Type
                Case 1
                    lbl13.Text = gudtラジオボックス項目Data(intJ).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intJ).mstrchkNm1
                Case 2
                    lbl13.Text = gudtラジオボックス項目Data(intJ).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intJ).mstrchkNm2
                Case 3
                    lbl13.Text = gudtラジオボックス項目Data(intJ).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intJ).mstrchkNm3
                Case 4
                    lbl13.Text = gudtラジオボックス項目Data(intJ).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intJ).mstrchkNm4
                Case 5
                    lbl13.Text = gudtラジオボックス項目Data(intJ).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intJ).mstrchkNm5
                Case 6
                    lbl13.Text = gudtラジオボックス項目Data(intJ).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intJ).mstrchkNm6
                Case 7
                    lbl13.Text = gudtラジオボックス項目Data(intJ).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intJ).mstrchkNm7
                Case 8
                    lbl13.Text = gudtラジオボックス項目Data(intJ).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intJ).mstrchkNm8
            End Select
        End If


        'ヘッダー項目の設定
        intJ = 1

        ' The heading names come from entry 1 with an offset of two: lblH01 takes mstrHeaderNm3
        ' and lblH16 takes mstrHeaderNm18. HeaderNm1 and HeaderNm2 are not used here.
        lblH01.Text = gudt帳票ヘッダー項目Data(intJ).mstrHeaderNm3
        lblH02.Text = gudt帳票ヘッダー項目Data(intJ).mstrHeaderNm4
        lblH03.Text = gudt帳票ヘッダー項目Data(intJ).mstrHeaderNm5
        lblH04.Text = gudt帳票ヘッダー項目Data(intJ).mstrHeaderNm6
        lblH05.Text = gudt帳票ヘッダー項目Data(intJ).mstrHeaderNm7
        lblH06.Text = gudt帳票ヘッダー項目Data(intJ).mstrHeaderNm8
        lblH07.Text = gudt帳票ヘッダー項目Data(intJ).mstrHeaderNm9
        lblH08.Text = gudt帳票ヘッダー項目Data(intJ).mstrHeaderNm10
        lblH09.Text = gudt帳票ヘッダー項目Data(intJ).mstrHeaderNm11
        lblH10.Text = gudt帳票ヘッダー項目Data(intJ).mstrHeaderNm12
        lblH11.Text = gudt帳票ヘッダー項目Data(intJ).mstrHeaderNm13
        lblH12.Text = gudt帳票ヘッダー項目Data(intJ).mstrHeaderNm14
        lblH13.Text = gudt帳票ヘッダー項目Data(intJ).mstrHeaderNm15
        lblH14.Text = gudt帳票ヘッダー項目Data(intJ).mstrHeaderNm16
        lblH15.Text = gudt帳票ヘッダー項目Data(intJ).mstrHeaderNm17
        lblH16.Text = gudt帳票ヘッダー項目Data(intJ).mstrHeaderNm18
    End Sub

    ''' <summary>
    ''' Defines the condition table's five columns and their defaults. Rows that set only NAME, POSY
    ''' and FROM still read back "" for To and 0 for TOFLAG, so for rows built here the CInt of
    ''' TOFLAG in Sub検索条件設定 does not meet DBNull. A second call on the same table would throw,
    ''' because Columns.Add rejects a name that already exists.
    ''' </summary>
    Private Sub subdtbTitle_New_Set(ByRef dtbtitle As DataTable)

        With dtbtitle

            'データテーブルクリア
            .Clear()

            'タイトル格納用テーブルフィールド作成
            .Columns.Add("NAME", GetType(System.String))
            .Columns.Add("POSY", GetType(Integer))
            .Columns.Add("FROM", GetType(System.String))
            ' The column is named "To", but the other methods write and read "TO". DataRow lookup
            ' falls back to a case-insensitive match when there is no exact one, so both spellings
            ' reach this column.
            .Columns.Add("To", GetType(System.String))
            .Columns.Add("TOFLAG", GetType(Integer))

            'タイトル格納用テーブルデフォルト値設定
            .Columns("NAME").DefaultValue = ""
            .Columns("POSY").DefaultValue = 0
            .Columns("FROM").DefaultValue = ""
            .Columns("To").DefaultValue = ""
            .Columns("TOFLAG").DefaultValue = 0

        End With

    End Sub

    ''' <summary>
    ''' Walks the 23 condition items of gFrmプリント範囲 in a fixed order and adds one row for each active
    ''' item, counting every added row in intJ. Most items add a row when their flag is 1. That row
    ''' copies the item's POSY, its name with every "*" removed, and the form's From and To text
    ''' boxes. Items 1, 6, 7, 8 and 19 also add a row reading "自由選択", with no To part, when their
    ''' flag is 10 or 11. Item 2 depends on the form's label visibility instead of its flag.
    ''' </summary>
    Private Sub Sub検索条件格納(ByRef dtbTitle As DataTable, ByRef intJ As Integer)

        Dim Row_Tit As DataRow

        For intLoopCnt As Integer = 1 To 23

            ' Inside the With block, .gudt項目Data refers to gFrmプリント範囲's array. The text boxes are
            ' reached by the full form name, which refers to the same object.
            With gFrmプリント範囲

                Select Case intLoopCnt

                    Case 1
                        'プリントタイトル１行目
                        If .gudt項目Data(intLoopCnt).mintFlag = 1 Or gintIni処理店舗 <> 99999 Then

                            ' intJ rises before the row is created, so after the first added row
                            ' it is 0, which is that row's index.
                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()

                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = gFrmプリント範囲.txt店舗From.Text

                            If gintIni処理店舗 = 99999 Then
                                Row_Tit("TO") = gFrmプリント範囲.txt店舗To.Text
                                Row_Tit("TOFLAG") = .gudt項目Data(intLoopCnt).mintToTxtFlag
                            End If

                            dtbTitle.Rows.Add(Row_Tit)

                        End If

                        ' Flags 10 and 11 add a fixed-text row with TOFLAG 0, so Sub検索条件設定 shows
                        ' only the name and the "自由選択" text for it.
                        If .gudt項目Data(intLoopCnt).mintFlag = 10 Or .gudt項目Data(intLoopCnt).mintFlag = 11 Then
                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()

                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = "自由選択"
                            Row_Tit("TO") = ""
                            Row_Tit("TOFLAG") = 0

                            dtbTitle.Rows.Add(Row_Tit)

                        End If
                    Case 2
                        ' Item 2 ignores its flag. It is added whenever the form shows lbl年月, and
                        ' it takes both year-month text boxes.
                        If gFrmプリント範囲.lbl年月.Visible = True Then

                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()
                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = gFrmプリント範囲.txt年月From.Text
                            Row_Tit("TO") = gFrmプリント範囲.txt年月To.Text
                            Row_Tit("TOFLAG") = .gudt項目Data(intLoopCnt).mintToTxtFlag
                            dtbTitle.Rows.Add(Row_Tit)

                        End If

                    Case 3

                        '日付
                        If .gudt項目Data(intLoopCnt).mintFlag = 1 Then

                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()
                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = gFrmプリント範囲.txt日付From.Text

                            ' The date's To value and To flag are copied only while txt日付To is
                            ' visible. Otherwise the defaults leave TOFLAG at 0 and only the From
                            ' date prints.
                            If gFrmプリント範囲.txt日付To.Visible = True Then
                                Row_Tit("TO") = gFrmプリント範囲.txt日付To.Text
                                Row_Tit("TOFLAG") = .gudt項目Data(intLoopCnt).mintToTxtFlag
                            End If

                            dtbTitle.Rows.Add(Row_Tit)

                        End If


                    Case 4

                        ' From item 4 on, each item with flag 1 adds one row from its own From and
                        ' To text boxes and its own To flag; the cases differ only in which text
                        ' boxes they read.
                        If .gudt項目Data(intLoopCnt).mintFlag = 1 Then

                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()
                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = gFrmプリント範囲.txt大分類From.Text
                            Row_Tit("TO") = gFrmプリント範囲.txt大分類To.Text
                            Row_Tit("TOFLAG") = .gudt項目Data(intLoopCnt).mintToTxtFlag
                            dtbTitle.Rows.Add(Row_Tit)

                        End If

                    Case 5
                        If .gudt項目Data(intLoopCnt).mintFlag = 1 Then

                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()
                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = gFrmプリント範囲.txt分類From.Text
                            Row_Tit("TO") = gFrmプリント範囲.txt分類To.Text
                            Row_Tit("TOFLAG") = .gudt項目Data(intLoopCnt).mintToTxtFlag
                            dtbTitle.Rows.Add(Row_Tit)

                        End If
                    Case 6
                        If .gudt項目Data(intLoopCnt).mintFlag = 1 Then

                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()
                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = gFrmプリント範囲.txt部門From.Text
                            Row_Tit("TO") = gFrmプリント範囲.txt部門To.Text
                            Row_Tit("TOFLAG") = .gudt項目Data(intLoopCnt).mintToTxtFlag
                            dtbTitle.Rows.Add(Row_Tit)

                        End If

                        ' Same free-selection row as for item 1, built from item 6's settings.
                        If .gudt項目Data(intLoopCnt).mintFlag = 10 Or .gudt項目Data(intLoopCnt).mintFlag = 11 Then
                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()

                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = "自由選択"
                            Row_Tit("TO") = ""
                            Row_Tit("TOFLAG") = 0

                            dtbTitle.Rows.Add(Row_Tit)

                        End If

                    Case 7
                        If .gudt項目Data(intLoopCnt).mintFlag = 1 Then

                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()
                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = gFrmプリント範囲.txt仕入先From.Text
                            Row_Tit("TO") = gFrmプリント範囲.txt仕入先To.Text
                            Row_Tit("TOFLAG") = .gudt項目Data(intLoopCnt).mintToTxtFlag
                            dtbTitle.Rows.Add(Row_Tit)
                        End If

                        ' Same free-selection row, built from item 7's settings.
                        If .gudt項目Data(intLoopCnt).mintFlag = 10 Or .gudt項目Data(intLoopCnt).mintFlag = 11 Then

                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()
                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = "自由選択"
                            Row_Tit("TO") = ""
                            Row_Tit("TOFLAG") = 0

                            dtbTitle.Rows.Add(Row_Tit)

                        End If
                    Case 8

                        If .gudt項目Data(intLoopCnt).mintFlag = 1 Then

                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()
                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = gFrmプリント範囲.txtメーカーFrom.Text
                            Row_Tit("TO") = gFrmプリント範囲.txtメーカーTo.Text
                            Row_Tit("TOFLAG") = .gudt項目Data(intLoopCnt).mintToTxtFlag
                            dtbTitle.Rows.Add(Row_Tit)

                        End If

                        If .gudt項目Data(intLoopCnt).mintFlag = 10 Or .gudt項目Data(intLoopCnt).mintFlag = 11 Then
                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()

                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = "自由選択"
                            Row_Tit("TO") = ""
                            Row_Tit("TOFLAG") = 0

                            dtbTitle.Rows.Add(Row_Tit)

                        End If
                    Case 9
                        If .gudt項目Data(intLoopCnt).mintFlag = 1 Then

                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()
                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = gFrmプリント範囲.txt商品From.Text
                            Row_Tit("TO") = gFrmプリント範囲.txt商品To.Text
                            Row_Tit("TOFLAG") = .gudt項目Data(intLoopCnt).mintToTxtFlag
                            dtbTitle.Rows.Add(Row_Tit)

                        End If

                    Case 10
                        If .gudt項目Data(intLoopCnt).mintFlag = 1 Then

                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()
                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = gFrmプリント範囲.txt得意先From.Text
                            Row_Tit("TO") = gFrmプリント範囲.txt得意先To.Text
                            Row_Tit("TOFLAG") = .gudt項目Data(intLoopCnt).mintToTxtFlag
                            dtbTitle.Rows.Add(Row_Tit)

                        End If
                    Case 11
                        If .gudt項目Data(intLoopCnt).mintFlag = 1 Then

                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()
                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = gFrmプリント範囲.txt担当者From.Text
                            Row_Tit("TO") = gFrmプリント範囲.txt担当者To.Text
                            Row_Tit("TOFLAG") = .gudt項目Data(intLoopCnt).mintToTxtFlag
                            dtbTitle.Rows.Add(Row_Tit)

                        End If
                    Case 12
                        If .gudt項目Data(intLoopCnt).mintFlag = 1 Then

                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()
                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = gFrmプリント範囲.txtクラスFrom.Text
                            Row_Tit("TO") = gFrmプリント範囲.txtクラスTo.Text
                            Row_Tit("TOFLAG") = .gudt項目Data(intLoopCnt).mintToTxtFlag
                            dtbTitle.Rows.Add(Row_Tit)

                        End If

                    Case 13
                        If .gudt項目Data(intLoopCnt).mintFlag = 1 Then

                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()
                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = gFrmプリント範囲.txt委託From.Text
                            Row_Tit("TO") = gFrmプリント範囲.txt委託To.Text
                            Row_Tit("TOFLAG") = .gudt項目Data(intLoopCnt).mintToTxtFlag
                            dtbTitle.Rows.Add(Row_Tit)

                        End If

                    Case 14
                        If .gudt項目Data(intLoopCnt).mintFlag = 1 Then

                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()
                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = gFrmプリント範囲.txtレポートFrom.Text
                            Row_Tit("TO") = gFrmプリント範囲.txtレポートTo.Text
                            Row_Tit("TOFLAG") = .gudt項目Data(intLoopCnt).mintToTxtFlag
                            dtbTitle.Rows.Add(Row_Tit)

                        End If
                    Case 15
                        If .gudt項目Data(intLoopCnt).mintFlag = 1 Then

                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()
                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = gFrmプリント範囲.txtレジFrom.Text
                            Row_Tit("TO") = gFrmプリント範囲.txtレジTo.Text
                            Row_Tit("TOFLAG") = .gudt項目Data(intLoopCnt).mintToTxtFlag
                            dtbTitle.Rows.Add(Row_Tit)

                        End If
                    Case 16
                        If .gudt項目Data(intLoopCnt).mintFlag = 1 Then

                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()
                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = gFrmプリント範囲.txt品番From.Text
                            ' Visual Basic identifiers are case-insensitive, so the lower-case
                            ' "to" in this name resolves the same way as any other casing.
                            Row_Tit("TO") = gFrmプリント範囲.txt品番to.Text
                            Row_Tit("TOFLAG") = .gudt項目Data(intLoopCnt).mintToTxtFlag
                            dtbTitle.Rows.Add(Row_Tit)

                        End If
                    Case 17

                        If .gudt項目Data(intLoopCnt).mintFlag = 1 Then

                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()
                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = gFrmプリント範囲.txtカラーFrom.Text
                            Row_Tit("TO") = gFrmプリント範囲.txtカラーTo.Text
                            Row_Tit("TOFLAG") = .gudt項目Data(intLoopCnt).mintToTxtFlag
                            dtbTitle.Rows.Add(Row_Tit)

                        End If
                    Case 18
                        If .gudt項目Data(intLoopCnt).mintFlag = 1 Then

                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()
                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = gFrmプリント範囲.txtサイズFrom.Text
                            Row_Tit("TO") = gFrmプリント範囲.txtサイズTo.Text
                            Row_Tit("TOFLAG") = .gudt項目Data(intLoopCnt).mintToTxtFlag
                            dtbTitle.Rows.Add(Row_Tit)

                        End If
                    Case 19
                        If .gudt項目Data(intLoopCnt).mintFlag = 1 Then

                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()
                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = gFrmプリント範囲.txt季節From.Text
                            Row_Tit("TO") = gFrmプリント範囲.txt季節To.Text
                            Row_Tit("TOFLAG") = .gudt項目Data(intLoopCnt).mintToTxtFlag
                            dtbTitle.Rows.Add(Row_Tit)

                        End If

                        ' Item 19 is the last item that can add a free-selection row.
                        If .gudt項目Data(intLoopCnt).mintFlag = 10 Or .gudt項目Data(intLoopCnt).mintFlag = 11 Then

                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()
                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = "自由選択"
                            Row_Tit("TO") = ""
                            Row_Tit("TOFLAG") = 0

                            dtbTitle.Rows.Add(Row_Tit)

                        End If
                    Case 20
                        If .gudt項目Data(intLoopCnt).mintFlag = 1 Then

                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()
                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = gFrmプリント範囲.txt年月日From.Text
                            Row_Tit("TO") = gFrmプリント範囲.txt年月日To.Text
                            Row_Tit("TOFLAG") = .gudt項目Data(intLoopCnt).mintToTxtFlag
                            dtbTitle.Rows.Add(Row_Tit)

                        End If
                    Case 21
                        If .gudt項目Data(intLoopCnt).mintFlag = 1 Then

                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()
                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = gFrmプリント範囲.txt年月日２From.Text
                            Row_Tit("TO") = gFrmプリント範囲.txt年月日２To.Text
                            Row_Tit("TOFLAG") = .gudt項目Data(intLoopCnt).mintToTxtFlag
                            dtbTitle.Rows.Add(Row_Tit)

                        End If
                    Case 22

                        If .gudt項目Data(intLoopCnt).mintFlag = 1 Then

                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()
                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = gFrmプリント範囲.txt年月日３From.Text
                            Row_Tit("TO") = gFrmプリント範囲.txt年月日３To.Text
                            Row_Tit("TOFLAG") = .gudt項目Data(intLoopCnt).mintToTxtFlag
                            dtbTitle.Rows.Add(Row_Tit)

                        End If

                    Case 23

                        If .gudt項目Data(intLoopCnt).mintFlag = 1 Then

                            intJ = intJ + 1
                            Row_Tit = dtbTitle.NewRow()
                            Row_Tit("POSY") = .gudt項目Data(intLoopCnt).mintPosY
                            Row_Tit("NAME") = Replace(.gudt項目Data(intLoopCnt).mstrName, "*", "")
                            Row_Tit("FROM") = gFrmプリント範囲.txt年月日４From.Text
                            Row_Tit("TO") = gFrmプリント範囲.txt年月日４To.Text
                            Row_Tit("TOFLAG") = .gudt項目Data(intLoopCnt).mintToTxtFlag
                            dtbTitle.Rows.Add(Row_Tit)

                        End If
                End Select

            End With
        Next


    End Sub
    ''' <summary>
    ''' Places the sorted rows onto ten fixed label groups: row 0 goes to lbl1 and its From, To and
    ''' Kara labels, row 1 to lbl2, and so on up to row 9 and lbl10. Each row used makes its name
    ''' and From labels visible with the row's text; the To and Kara labels appear only when TOFLAG
    ''' is 1. Rows from index 10 on are read but match no case, so they do not print. With intmax -1
    ''' the loop does not run and every label keeps its layout state.
    ''' </summary>
    Private Sub Sub検索条件設定(ByVal dtbTitle As DataTable, ByVal intmax As Integer)


        Dim Row_Tit As DataRow
        Dim i As Integer

        ' intmax is the last row index, not the count, so the bound is inclusive: with 3 rows
        ' intmax is 2 and rows 0, 1 and 2 are read.
        For i = 0 To intmax

            Row_Tit = dtbTitle.Rows(i)

            Select Case i

                Case 0

                    ' When TOFLAG is not 1, the To and Kara labels keep their layout visibility
                    ' and text; nothing in this method hides them.
                    If CInt(Row_Tit("TOFLAG")) = 1 Then
                        lbl1Kara.Visible = True
                        lbl1To.Visible = True
                        lbl1To.Text = Row_Tit("TO")
                    End If

                    lbl1.Visible = True
                    lbl1From.Visible = True

                    lbl1.Text = Row_Tit("NAME")
                    lbl1From.Text = Row_Tit("FROM")

                Case 1

                    If CInt(Row_Tit("TOFLAG")) = 1 Then
                        lbl2Kara.Visible = True
                        lbl2To.Visible = True
                        lbl2To.Text = Row_Tit("TO")
                    End If

                    lbl2.Visible = True
                    lbl2From.Visible = True
                    lbl2.Text = Row_Tit("NAME")
                    lbl2From.Text = Row_Tit("FROM")

                Case 2

                    If CInt(Row_Tit("TOFLAG")) = 1 Then
                        lbl3Kara.Visible = True
                        lbl3To.Visible = True
                        lbl3To.Text = Row_Tit("TO")
                    End If

                    lbl3.Visible = True
                    lbl3From.Visible = True
                    lbl3.Text = Row_Tit("NAME")
                    lbl3From.Text = Row_Tit("FROM")

                Case 3

                    If CInt(Row_Tit("TOFLAG")) = 1 Then
                        lbl4Kara.Visible = True
                        lbl4To.Visible = True
                        lbl4To.Text = Row_Tit("TO")
                    End If

                    lbl4.Visible = True
                    lbl4From.Visible = True
                    lbl4.Text = Row_Tit("NAME")
                    lbl4From.Text = Row_Tit("FROM")

                Case 4

                    If CInt(Row_Tit("TOFLAG")) = 1 Then

                        lbl5Kara.Visible = True
                        lbl5To.Visible = True
                        lbl5To.Text = Row_Tit("TO")

                    End If

                    lbl5.Visible = True
                    lbl5From.Visible = True
                    lbl5.Text = Row_Tit("NAME")
                    lbl5From.Text = Row_Tit("FROM")

                Case 5

                    If CInt(Row_Tit("TOFLAG")) = 1 Then

                        lbl6Kara.Visible = True
                        lbl6To.Visible = True
                        lbl6To.Text = Row_Tit("TO")

                    End If

                    lbl6.Visible = True
                    lbl6From.Visible = True
                    lbl6.Text = Row_Tit("NAME")
                    lbl6From.Text = Row_Tit("FROM")

                Case 6

                    If CInt(Row_Tit("TOFLAG")) = 1 Then
                        lbl7Kara.Visible = True
                        lbl7To.Visible = True
                        lbl7To.Text = Row_Tit("TO")
                    End If

                    lbl7.Visible = True
                    lbl7From.Visible = True
                    lbl7.Text = Row_Tit("NAME")
                    lbl7From.Text = Row_Tit("FROM")

                Case 7

                    If CInt(Row_Tit("TOFLAG")) = 1 Then
                        lbl8Kara.Visible = True
                        lbl8To.Visible = True
                        lbl8To.Text = Row_Tit("TO")
                    End If

                    lbl8.Visible = True
                    lbl8From.Visible = True
                    lbl8.Text = Row_Tit("NAME")
                    lbl8From.Text = Row_Tit("FROM")

                Case 8

                    ' Rows 8 and 9 fill the last two label groups. The case list ends at 9,
                    ' matching the ten groups bound in InitializeReport.
                    If CInt(Row_Tit("TOFLAG")) = 1 Then
                        lbl9Kara.Visible = True
                        lbl9To.Visible = True
                        lbl9To.Text = Row_Tit("TO")
                    End If

                    lbl9.Visible = True
                    lbl9From.Visible = True
                    lbl9.Text = Row_Tit("NAME")
                    lbl9From.Text = Row_Tit("FROM")

                Case 9

                    If CInt(Row_Tit("TOFLAG")) = 1 Then
                        lbl10Kara.Visible = True
                        lbl10To.Visible = True
                        lbl10To.Text = Row_Tit("TO")
                    End If

                    lbl10.Visible = True
                    lbl10From.Visible = True
                    lbl10.Text = Row_Tit("NAME")
                    lbl10From.Text = Row_Tit("FROM")

            End Select

        Next

    End Sub

#End Region
End Class
