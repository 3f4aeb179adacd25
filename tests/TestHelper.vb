Imports System.Threading

''' <summary>
''' Runs the program as Main does and answers the windows that wait for a person.
''' </summary>
Public Module TestHelper

    ''' <summary>Texts of the message boxes closed during the last run.</summary>
    Public gMsgBoxes As New List(Of String)
    ''' <summary>Called for every other window that opens during a run; the default closes it.</summary>
    Public gOnWindow As Action(Of Form)
    ''' <summary>The file the next file dialog answers with, Nothing to cancel it.</summary>
    Public gDialogFile As String

    Public ReadOnly Property OutDir As String
        Get
            Return AppDomain.CurrentDomain.BaseDirectory
        End Get
    End Property

    ''' <summary>Runs SQL against the database of the init settings.</summary>
    Public Sub subSql(ByVal strSQL As String)
        Dim ini = New clsCommDB With {.mstrPATH = OutDir.TrimEnd("/"c, "\"c)}
        Assert.True(ini.pfc共通開始(Nothing))
        Using cnn As New Npgsql.NpgsqlConnection(ini.Xml初期設定.Xmlオラクル)
            cnn.Open()
            Using cmd As New Npgsql.NpgsqlCommand(strSQL, cnn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>Replaces the rows of every table with tests/data.sql.</summary>
    Public Sub subLoadRows()
        subSql(File.ReadAllText(Path.Combine(OutDir, "data.sql")))
    End Sub

    ''' <summary>Sets every global back to its state at process start.</summary>
    Private Sub subReset()
        mcnnMate = New Npgsql.NpgsqlConnection
        gobjCommDB = New clsCommDB
        gobjCommDB.mfncFileDialog = Function(dlg)
                                        If gDialogFile Is Nothing Then Return DialogResult.Cancel
                                        dlg.FileName = gDialogFile
                                        Return DialogResult.OK
                                    End Function
        gobjTenpo = New clsTenpo : gobjBunri = New clsBunri : gobjBumon = New clsBumon
        gobjTanto = New clsTanto : gobjSystm = New clsSystm : gobjSiire = New clsSiire
        gobjMaker = New clsMaker : gobjSyohn = New clsSyohn : gobjSyohn_h = New clsSyohn
        gobjSNAME = New clsSNAME : gobj日付管理 = New cls日付管理
        gFrmMs_Get = New FrmMs_Get : gFrm集計明細 = New Frm集計明細 : gFrmプリント範囲 = New Frmプリント範囲
        gdtbMain = New DataTable : gdtbSyohn_H = New DataTable : gdtbBumon_H = New DataTable
        gMsgBoxes.Clear()
    End Sub

    ''' <summary>
    ''' Starts the program on an STA thread; subSteps runs once the print-range screen is shown.
    ''' The program ends when the steps close the screen, or after the steps otherwise.
    ''' </summary>
    Public Sub subRun(ByVal subSteps As Action, Optional ByVal subBefore As Action = Nothing)
        Dim exError As Exception = Nothing
        Dim th As New Thread(
            Sub()
                Try
                    subReset()
                    If subBefore IsNot Nothing Then subBefore()
                    Dim tmr As New Windows.Forms.Timer With {.Interval = 50}
                    AddHandler tmr.Tick, AddressOf subAnswerWindows
                    tmr.Start()
                    Dim frmScreen As Frmプリント範囲 = gFrmプリント範囲
                    AddHandler frmScreen.Shown,
                        Sub()
                            frmScreen.BeginInvoke(
                                Sub()
                                    Try
                                        subSteps()
                                    Catch ex As Exception
                                        exError = ex
                                    End Try
                                    If frmScreen.Visible Then frmScreen.Close()
                                End Sub)
                        End Sub
                    Application.Run(New mFrmMT0223)
                    tmr.Dispose()
                Catch ex As Exception
                    exError = ex
                End Try
            End Sub)
        th.SetApartmentState(ApartmentState.STA)
        th.Start()
        Assert.True(th.Join(120000), "the program did not end")
        If exError IsNot Nothing Then Throw New Exception("run failed", exError)
    End Sub

    ''' <summary>Closes message boxes (keeping their text) and hands other windows to gOnWindow.</summary>
    Private Sub subAnswerWindows(ByVal sender As Object, ByVal e As EventArgs)
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
            If TypeOf frm Is mFrmMT0223 OrElse TypeOf frm Is Frmプリント範囲 OrElse TypeOf frm Is Frm集計明細 Then Continue For
            If frm.Modal AndAlso frm.DialogResult <> DialogResult.None Then Continue For     'answered, still closing (window manager)
            If frm.GetType.Name.Contains("MessageBox") Then
                gMsgBoxes.Add(CStr(frm.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm)))
                frm.DialogResult = DialogResult.Cancel
            ElseIf gOnWindow IsNot Nothing Then
                gOnWindow(frm)
            Else
                frm.Close()
            End If
        Next
    End Sub

    ''' <summary>Presses a function key on the screen (13 to 24 are Shift+F1 to Shift+F12).</summary>
    Public Sub subKey(ByVal intKey As Integer)
        gFrmプリント範囲.subFkey_Click(intKey)
    End Sub

End Module
