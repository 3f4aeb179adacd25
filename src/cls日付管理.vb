''' <summary>
''' 日付管理：週の範囲と締め月の範囲（日付は yyyyMMdd の数値）
''' </summary>
Public Class cls日付管理
    Public mint週開始 As Integer           '週の開始曜日（0:日曜）
    Public mint期首 As Integer
    Public mint締日 As Integer             '0 または 28 以上は月末締め
    Public mintStartDate As Integer
    Public mintEndDate As Integer
    Public mintStart週日付 As Integer
    Public mintEnd週日付 As Integer
    Public mintStart月日付 As Integer
    Public mintEnd月日付 As Integer

    Private Function fncDate(ByVal intDate As Integer) As Date
        ' Splits yyyyMMdd by integer division; an impossible month or day makes the Date
        ' constructor throw.
        Return New Date(intDate \ 10000, intDate \ 100 Mod 100, intDate Mod 100)
    End Function

    Private Function fncYMD(ByVal datDate As Date) As Integer
        Return CInt(Format(datDate, "yyyyMMdd"))
    End Function

    ''' <summary>
    ''' mintStartDate を含む週（mint週開始 曜日から7日間）
    ''' </summary>
    Public Function Fnc日付範囲取得() As Boolean
        Dim datStart As Date = fncDate(mintStartDate)
        ' Days back to the week start: DayOfWeek 3 with mint週開始 1 gives (3-1+7) Mod 7 = 2; the +7
        ' turns Sunday with start 1 into 6, not -1.
        datStart = datStart.AddDays(-((datStart.DayOfWeek - mint週開始 + 7) Mod 7))
        mintStart週日付 = fncYMD(datStart)
        mintEnd週日付 = fncYMD(datStart.AddDays(6))
        Return True
    End Function

    ''' <summary>
    ''' mintStartDate を含む締め月（前月締日の翌日～当月締日）
    ''' </summary>
    Public Function Fnc年月範囲取得() As Boolean
        Dim datDate As Date = fncDate(mintStartDate)
        Dim datEnd As Date
        If mint締日 = 0 Or mint締日 >= 28 Then
            datEnd = New Date(datDate.Year, datDate.Month, 1).AddMonths(1).AddDays(-1)
        Else
            ' With 締日 20, day 25 moves the end to next month's 20th and the start to this month's
            ' 21st; day 15 keeps this month's 20th and starts on the previous month's 21st.
            datEnd = New Date(datDate.Year, datDate.Month, mint締日)
            If datDate.Day > mint締日 Then
                datEnd = datEnd.AddMonths(1)
            End If
        End If
        mintEnd月日付 = fncYMD(datEnd)
        If mint締日 = 0 Or mint締日 >= 28 Then
            ' Month-end closing starts on the 1st of the end month.
            mintStart月日付 = fncYMD(New Date(datEnd.Year, datEnd.Month, 1))
        Else
            mintStart月日付 = fncYMD(datEnd.AddMonths(-1).AddDays(1))
        End If
        Return True
    End Function

End Class
