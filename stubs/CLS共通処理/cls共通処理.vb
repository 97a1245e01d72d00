'//=====================================================================================
'// Stand-in for the suite's common date class (CLS共通処理): the week, closing-month,
'// fiscal-quarter and fiscal-year ranges around a reference date.
'//=====================================================================================
Namespace CLS共通処理

    Public Class cls共通処理

        Public mintStartDate As Integer                 '基準日付 yyyymmdd
        Public mintEndDate As Integer
        Public mint週開始 As Integer                    '週の開始曜日(1:日曜～7:土曜)
        Public mint期首 As Integer                      '期首月(1～12)
        Public mint締日 As Integer                      '締日(0,31:月末)

        Public mintStart週日付 As Integer
        Public mintEnd週日付 As Integer
        Public mintStart月日付 As Integer
        Public mintEnd月日付 As Integer
        Public mintStart４半日付 As Integer
        Public mintEnd４半日付 As Integer
        Public mintStart年日付 As Integer
        Public mintEnd年日付 As Integer

        Private Shared Function fncDate(ByVal intYmd As Integer) As Date
            Return New Date(intYmd \ 10000, (intYmd \ 100) Mod 100, intYmd Mod 100)
        End Function

        Private Shared Function fncYmd(ByVal dtm As Date) As Integer
            Return dtm.Year * 10000 + dtm.Month * 100 + dtm.Day
        End Function

        ''' <summary>
        ''' 基準日付を含む週の範囲を求める
        ''' </summary>
        Public Function Fnc日付範囲取得() As Boolean
            Dim dtm As Date = fncDate(mintStartDate)
            Dim int開始 As Integer = If(mint週開始 >= 1 And mint週開始 <= 7, mint週開始, 1)
            Dim dtm開始 As Date = dtm.AddDays(-((Weekday(dtm) - int開始 + 7) Mod 7))
            mintStart週日付 = fncYmd(dtm開始)
            mintEnd週日付 = fncYmd(dtm開始.AddDays(6))
            Return True
        End Function

        ''' <summary>
        ''' 締月(intYear年intMonth月締め)の締日。締日 0,31 や月の日数を超える締日は月末
        ''' </summary>
        Private Function fnc締日(ByVal intYear As Integer, ByVal intMonth As Integer) As Date
            Dim dtm月初 As Date = New Date(intYear, 1, 1).AddMonths(intMonth - 1)
            Dim int月末 As Integer = Date.DaysInMonth(dtm月初.Year, dtm月初.Month)
            If mint締日 <= 0 Or mint締日 >= int月末 Then
                Return dtm月初.AddDays(int月末 - 1)
            End If
            Return dtm月初.AddDays(mint締日 - 1)
        End Function

        ''' <summary>
        ''' 基準日付を含む締月・期首からの四半期・年度の範囲を求める
        ''' </summary>
        Public Function Fnc年月範囲取得() As Boolean
            Dim dtm As Date = fncDate(mintStartDate)
            Dim int年 As Integer = dtm.Year
            Dim int月 As Integer = dtm.Month
            If dtm > fnc締日(int年, int月) Then
                int月 = int月 + 1
            End If
            Dim int期首 As Integer = If(mint期首 >= 1 And mint期首 <= 12, mint期首, 1)
            Dim int経過 As Integer = ((int月 - int期首) Mod 12 + 12) Mod 12

            mintStart月日付 = fncYmd(fnc締日(int年, int月 - 1).AddDays(1))
            mintEnd月日付 = fncYmd(fnc締日(int年, int月))
            mintStart４半日付 = fncYmd(fnc締日(int年, int月 - int経過 Mod 3 - 1).AddDays(1))
            mintEnd４半日付 = fncYmd(fnc締日(int年, int月 - int経過 Mod 3 + 2))
            mintStart年日付 = fncYmd(fnc締日(int年, int月 - int経過 - 1).AddDays(1))
            mintEnd年日付 = fncYmd(fnc締日(int年, int月 - int経過 + 11))
            Return True
        End Function

    End Class

End Namespace
