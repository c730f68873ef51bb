Imports dbZavpit

''' <summary>
''' Each test gets a new instance from xUnit, so the constructor rebuilds the plan and the captured
''' events for every test; the report text is read back from the output file after the export.
''' </summary>
Public Class WordReportTests
    ''' <summary>
    ''' The constructor puts this temporary path into ZAVPIT_WORD_OUTPUT, and the tests read the
    ''' report from this file.
    ''' </summary>
    ReadOnly output As String = IO.Path.GetTempFileName()
    ReadOnly root As Zavpit.Property
    ReadOnly messages As New List(Of String)
    ReadOnly errors As New List(Of Exception)
    ''' <summary>
    ''' Starts at -1 so the checks for 100 only pass if OnDeel was raised during the export.
    ''' </summary>
    Dim percent As Integer = -1

    ''' <summary>A plan of 4 people, 2 days from 2026-07-01 and 2 shifts, with its report tables.</summary>
    Public Sub New()
        ' Set before any export runs, so the report goes to this test's own file.
        Environment.SetEnvironmentVariable("ZAVPIT_WORD_OUTPUT", output)
        root = New Zavpit.Property(New DataSetZavpit())
        root.Name = "Поход"
        root.MemberNum = 4
        root.DateStart = New Date(2026, 7, 1)
        root.Count = 2
        ' Two shifts. Each row of the report tables below ends with a shift number, "1" or "2".
        CType(root.Find(Of Zavpit.Gangs)(), Zavpit.Gangs).Count = 2
        ' This comment is what appears in the day heading as "Дежурная смена №1 (Повара).".
        Zavpit.Gang.GetRow(root.Data, 1).Comment = "Повара"
        With root.Report
            ' Columns: product, amount, unit, grams, an empty column, shift. With Smen = 0 the two
            ' Гречка rows add to 0.9 кг and the grams to 400 + 320 + 8 = 728; with Smen = 2 only
            ' 0.4 кг and 320 + 8 = 328 remain.
            .tblPrintList.Rows.Add("Гречка", 0.5, "кг", 400.0, "", "1")
            .tblPrintList.Rows.Add("Гречка", 0.4, "кг", 320.0, "", "2")
            .tblPrintList.Rows.Add("Чай", 8.0, "гр", 8.0, "", "2")
            .tblDaysRasklad.Rows.Add(root.Data.tblDays(0).Id, New Date(2026, 7, 1), "Дежурная смена №1. ")
            ' Dinner and supper fall on the first day and breakfast on the next. Divided by 4
            ' people, the meal weights are 320/4 = 80, 8/4 = 2 and 200/4 = 50 гр.
            .tblPrintRasklad.Rows.Add("Гречка", 0.4, "кг", 320.0, "", New Date(2026, 7, 1), "dinner", "1")
            .tblPrintRasklad.Rows.Add("Чай", 8.0, "гр", 8.0, "", New Date(2026, 7, 1), "supper", "1")
            .tblPrintRasklad.Rows.Add("Сыр", 0.2, "кг", 200.0, "", New Date(2026, 7, 2), "breakfast", "2")
        End With
    End Sub

    Function Export() As clsWordReport
        Dim word As New clsWordReport()
        AddHandler word.OnMessage, Sub(m) messages.Add(m)
        ' OnError passes its exception ByRef, so the handler is declared the same way.
        AddHandler word.OnError, Sub(ByRef e) errors.Add(e)
        AddHandler word.OnDeel, Sub(p) percent = p
        word.Rasklad = root
        Return word
    End Function

    <Fact>
    Public Sub ShoppingListAddsAmountsOfOneProduct()
        Dim word = Export()
        word.Smen = 0
        word.PrintTitule("Общий список закупок")
        word.PrintListReport()

        Dim text = IO.File.ReadAllText(output)
        Assert.Empty(errors)
        Assert.Contains("Общий список закупок" & vbLf & "Поход", text)
        ' Two days from 2026-07-01, so the plan ends on 2026-07-02.
        Assert.Contains("Поход с " & New Date(2026, 7, 1).ToShortDateString() & " по " & New Date(2026, 7, 2).ToShortDateString() & ".", text)
        Assert.Contains("Количество участников:  4 человек(а).", text)
        ' The expected number is formatted with the current culture, matching how the report
        ' prints 0.9.
        Assert.Contains("| Гречка | 0.9 | кг |  |  |".Replace("0.9", (0.9).ToString()), text)
        Assert.Contains("| Чай | 8 | гр |  |  |", text)
        Assert.Contains("| ВСЕГО: | 728 | гр |  |  |", text)
        Assert.Equal(100, percent)
        Assert.Equal({"Экспорт отчёта успешно завершён."}, messages)
    End Sub

    <Fact>
    Public Sub ShoppingListOfOneShift()
        Dim word = Export()
        ' Only rows whose last column is "2" are counted.
        word.Smen = 2
        word.PrintTitule("Список")
        word.PrintListReport()

        Dim text = IO.File.ReadAllText(output)
        Assert.Contains("| Гречка | 0.4 | кг |  |  |".Replace("0.4", (0.4).ToString()), text)
        Assert.Contains("| ВСЕГО: | 328 | гр |  |  |", text)
    End Sub

    <Fact>
    Public Sub DayPlanHasDinnerSupperAndNextBreakfast()
        Dim word = Export()
        word.Smen = 0
        word.PrintTitule("Раскладка")
        word.PrintRaskladReport()

        Dim text = IO.File.ReadAllText(output)
        Assert.Empty(errors)
        Dim day = New Date(2026, 7, 1).ToShortDateString()
        Dim nextDay = New Date(2026, 7, 2).ToShortDateString()
        Assert.Contains("| Дежурная смена №1 (Повара).  | Wednesday |", text)
        Assert.Contains("| Обед   " & day & " | Ужин  " & day & " | Завтрак  " & nextDay & " |", text)
        Assert.Contains("| Гречка | 0.4 кг | Чай | 8 гр | Сыр | 0.2 кг |".Replace("0.4", (0.4).ToString()).Replace("0.2", (0.2).ToString()), text)
        Assert.Contains("| Удельный вес обеда  80 гр | Удельный вес ужина  2 гр | Удельный вес завтрака  50 гр |", text)
        ' 80 + 2 + 50 = 132 гр per person.
        Assert.Contains("| Удельный вес рациона  132 гр |", text)
        ' 132 гр × 4 people = 528 гр. Carriage returns are stripped so that only line feeds
        ' separate the two rows.
        Assert.Contains("| Удельный вес: | 132 гр |" & vbCrLf.Substring(1) & "| Общий вес: | 528 гр |", text.Replace(vbCr, ""))
        Assert.Equal(100, percent)
        Assert.Single(messages)
    End Sub

    <Fact>
    Public Sub ErrorGoesToOnError()
        ' Adds a day row with Id 99 and an empty label. The test expects the
        ' NullReferenceException that follows to reach OnError, not the caller, with no success
        ' message.
        root.Report.tblDaysRasklad.Rows.Add(99, New Date(2030, 1, 1), "")
        Dim word = Export()
        word.PrintTitule("Раскладка")
        word.PrintRaskladReport()

        Assert.IsType(Of NullReferenceException)(Assert.Single(errors))
        Assert.Empty(messages)
    End Sub
End Class
