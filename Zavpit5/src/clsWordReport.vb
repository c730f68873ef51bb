' Builds a Word report for a Rasklad through the clsWord wrapper held in Report. Setting Rasklad
' copies the trip's headline figures into shared variables. PrintTitule then writes the page
' setup, top and bottom titles and trip summary, and it is the only method here that calls
' OpenWord, so it has to run first. Next, PrintListReport writes one product list, or
' PrintRaskladReport writes a table for each day followed by a weight summary. Both report methods
' catch their own exceptions, raise OnError, and report progress through OnDeel and completion
' through OnMessage.
Option Explicit On
Imports Zavpit
Imports Microsoft.Office.Interop.Word

Public Class clsWordReport

  Private ActiveDay As Integer
  Private ActiveDate As Date
  Private ActiveOptionAll As Boolean
  Private ActiveTrapeza As Integer
  ''' <summary>
  ''' Smen picks which gang's rows FillList keeps: 0 keeps every row, a positive value keeps only
  ''' rows whose Gang text equals it, and a negative value keeps none. PrintDayReport prints the
  ''' duty gang line only when Smen is 0 or less.
  ''' </summary>
  Public Smen As Integer, ActiveSmena As Integer
  Private addH As Integer, addT As Integer
  ''' <summary>
  ''' These colour values are passed as they stand to SetCellsColor and SetTableBackgroundColor, for
  ''' header cells, summary rows and per-meal weight cells.
  ''' </summary>
  Private HeadColor As WdColor = 14737632
  Private SummaryColor As WdColor = 128
  Private SummarySubColor As Integer = 10996223
  ''' <summary>
  ''' Every font size in the report is an offset from this base; for example, the titule header uses
  ''' 12 + 3 = 15 and the per-meal weight cells use 12 - 2 = 10.
  ''' </summary>
  Private MainFontSize As Integer = 12
  ''' <summary>
  ''' A single wrapper instance carries the Word cursor between calls, so each print method starts
  ''' writing wherever the previous one left the selection.
  ''' </summary>
  Private Report As New clsWord
  Private root As Node
  ''' <summary>
  ''' The setter is the only place in this class that fills intCountPeople, intCountDay, dateBegin,
  ''' dateEnd and strDiffRasklad. Those values feed the titule text and every per-person weight
  ''' division, so Rasklad must be set before any print method runs.
  ''' </summary>
  Public Property Rasklad() As Node
    Get
      Return root
    End Get
    Set(ByVal value As Node)
      root = value
      ' Assigning Nothing clears root but leaves the previously copied figures in place. The cast
      ' to Zavpit.Property means the assigned Node has to be that type, or the cast throws.
      If Not root Is Nothing Then
        With CType(value, Zavpit.Property)
          intCountPeople = .MemberNum
          intCountDay = .Count
          dateBegin = .DateStart
          dateEnd = .DateEnd
          strDiffRasklad = .Name
        End With
      End If
    End Set
  End Property

  ''' <summary>
  ''' OnDeel carries a percentage from 0 to 100. OnError is raised from the Catch blocks of the two
  ''' report methods instead of letting the exception propagate.
  ''' </summary>
  Public Event OnError(ByRef e As Exception)
  Public Event OnMessage(ByVal message As String)
  Public Event OnDeel(ByVal percent As Integer)

  ''' <summary>
  ''' This is a scratch dataset reused across calls; FillList clears its print list before each
  ''' rebuild.
  ''' </summary>
  Private reportTables As New DataSetReport

  Public Function PrintTitule(ByVal strHeader As String) As Boolean
    Report.OpenWord()
    Report.SetPole(2, 1.5, 1.5, 1.5)

    Report.OpenTopTitule()
    Report.Bold = True
    Report.Italic = False

    Report.SetAlign("Center")
    Report.SetFontSize(MainFontSize + 3)
    Report.InsertText(strHeader)
    Report.Enter()
    Report.SetFontSize(MainFontSize + 2)
    Report.Bold = False
    Report.InsertText(strDiffRasklad)

    Report.CloseTitule()

    Report.OpenBottomTitule()
    Report.SetAlign("Right")
    Report.SetFontSize(MainFontSize - 1)
    Report.Bold = True
    Report.Italic = True
    Report.InsertText("Product of Sample Studio")
    Report.InsertCopyRight()
    Report.Enter()
    Report.SetFontSize(MainFontSize - 2)
    Report.Bold = False
    Report.InsertText("mailto:support@mail.example")
    Report.Enter()
    Report.InsertText("http://www.site.example")
    Report.Enter()
    Report.InsertText(Now.ToString())
    Report.Enter()
    Report.InsertNumPage()
    Report.CloseTitule()

    ' 12 / 3 gives 4.0 here and 12 / 2 gives 6.0 further down. With these tiny font sizes, Enter
    ' produces a thin spacer line rather than a full blank line.
    Report.SetFontSize(MainFontSize / 3)
    Report.Enter()
    Report.SetAlign("Center")
    Report.SetFontSize(MainFontSize + 1)
    Report.Bold = True
    Report.Italic = False
    Report.InsertText("Поход с " & dateBegin.ToShortDateString & " по " & dateEnd.ToShortDateString & ".")
    Report.Enter()
    Report.InsertText("Общая продолжительность: " & intCountDay & " дней(дня).")
    Report.Enter()
    Report.InsertText("Количество участников:  " & intCountPeople & " человек(а).")
    Report.Enter()
    Report.Bold = False
    Report.SetFontSize(MainFontSize / 2)
    Report.Enter()

    ' The function has no failure path of its own and returns True whenever it completes; an
    ' exception from the wrapper propagates to the caller.
    Return True
  End Function

  ''' <summary>
  ''' Writes one five-column table listing each product once, sorted by name, with a header row and
  ''' a closing total row. That is why it has table.Count + 2 rows.
  ''' </summary>
  Public Sub PrintListReport()
    Try
      RaiseEvent OnDeel(0)
      ' FillList has to run first, because it both fills reportTables.tblPrintList and returns the
      ' gram total shown in the last row.
      Dim TotalWeight As Integer = FillList()

      Dim table As BindingSource = New BindingSource(reportTables, reportTables.tblPrintList.ToString())
      table.Sort = "Product"

      ' The column cells are Product, Amount, Unit, cost and notes. Only the first three are
      ' filled for each product; the cost and notes cells stay empty for handwritten entries.
      Report.InsertTable(table.Count + 2, 5)
      Report.SetFontSize(MainFontSize)
      Report.Bold = True
      Report.SetAlign("Left")
      Report.InsertText("Наименование   ")
      Report.SetCellsColor(HeadColor)
      Report.SetTableAlign("Center")
      Report.Move("right")
      Report.SetFontSize(MainFontSize)
      Report.Bold = True
      Report.SetAlign("Center")
      Report.InsertText("Кол-во")
      Report.SetCellsColor(HeadColor)
      Report.Move("right")
      Report.SetFontSize(MainFontSize)
      Report.Bold = True
      Report.InsertText("Ед.")
      Report.SetCellsColor(HeadColor)
      Report.Move("right")
      Report.SetFontSize(MainFontSize)
      Report.Bold = True
      Report.SetAlign("Center")
      Report.InsertText(" Стоимость ")
      Report.SetCellsColor(HeadColor)
      Report.Move("right")
      Report.SetFontSize(MainFontSize)
      Report.Bold = True
      Report.SetAlign("Center")
      Report.InsertText("               Для заметок")
      Report.SetCellsColor(HeadColor)

      Report.Move("down")
      ' After the header the cursor sits in column 5. Moving down and then left twice leaves it in
      ' column 3, which is the same place each loop iteration ends, so the two moves at the top of
      ' the loop always reach column 1.
      Report.Move("left") : Report.Move("left")
      For i As Integer = 0 To table.Count - 1
        Report.Move("left") : Report.Move("left")
        Report.SetFontSize(MainFontSize)
        Report.Bold = False
        Report.SetAlign("Left")
        Dim row1 As DataRowView = table(i)
        Report.InsertText(row1("Product").ToString)
        Report.Move("right")
        Report.SetFontSize(MainFontSize)
        Report.Bold = False
        Report.SetAlign("Right")
        Report.InsertText(row1("Amount").ToString)

        Report.Move("right")
        Report.SetFontSize(MainFontSize)
        Report.Bold = False
        Report.SetAlign("Right")
        Report.InsertText(row1("Unit").ToString)
        Report.Move("down")
        ' Progress is taken before the row counts as done; with 4 products it reports 0, 25, 50
        ' and 75, and the final 100 is raised after the total row. With no products the loop is
        ' skipped, so no division by zero occurs.
        RaiseEvent OnDeel(CInt(i * 100 / table.Count))
      Next

      ' The last product row ended in column 3 one row down, so these two moves bring the cursor
      ' to column 1 of the total row.
      Report.Move("left") : Report.Move("left")
      Report.SetFontSize(MainFontSize)
      Report.Bold = True
      Report.SetAlign("Left")
      Report.SetCellsColor(SummaryColor)
      Report.InsertText("ВСЕГО:")
      Report.Move("right")
      Report.SetFontSize(MainFontSize)
      Report.Bold = True
      Report.SetCellsColor(SummaryColor)
      Report.SetAlign("Right")
      ' The total is the summed Weight in grams, not the sum of Amount. It is placed in the Amount
      ' column, with the unit text written in the next cell.
      Report.InsertText(TotalWeight.ToString)
      Report.SetCellsColor(SummaryColor)
      Report.Move("right")
      Report.SetFontSize(MainFontSize)
      Report.Bold = True
      Report.SetAlign("Right")
      Report.InsertText("гр")
      Report.SetCellsColor(SummaryColor)
      Report.Move("right")
      Report.SetCellsColor(SummaryColor)
      Report.Move("right")
      Report.SetCellsColor(SummaryColor)
      Report.Move("right")
      Report.Move("down")
      RaiseEvent OnDeel(100)
      RaiseEvent OnMessage("Экспорт отчёта успешно завершён.")
    Catch e As Exception
      RaiseEvent OnError(e)
    End Try
  End Sub

  ''' <summary>
  ''' Rebuilds the print list from root.Report.tblPrintList, merging rows that share a Product, and
  ''' returns the total Weight of every source row kept. For example, two kept rows for one product
  ''' with amounts 200 and 300 and weights 200 and 300 become one row with Amount 500, and the total
  ''' grows by 500.
  ''' </summary>
  Private Function FillList() As Integer
    reportTables.tblPrintList.Rows.Clear()

    Dim sourceTable As dbZavpitReports.DataSetZavpitReports.tblPrintListDataTable = root.Report.tblPrintList
    Dim total As Integer = 0

    For i As Integer = 0 To sourceTable.Rows.Count - 1
      Dim sourceRow As dbZavpitReports.DataSetZavpitReports.tblPrintListRow = sourceTable.Rows(i)
      ' VB evaluates And before Or, so the test reads as (Smen > 0 And Gang matches) Or Smen = 0.
      ' Both operators evaluate every operand.
      If Smen > 0 And sourceRow.Gang = Smen.ToString Or Smen = 0 Then
        ' Rows.Find looks up by primary key, so tblPrintList needs Product as its key; without a
        ' key, Find throws.
        Dim row As DataSetReport.tblPrintListRow = reportTables.tblPrintList.Rows.Find(sourceRow.Product)

        If row Is Nothing Then
          reportTables.tblPrintList.Rows.Add(sourceRow.Product, sourceRow.Amount, sourceRow.Unit, sourceRow.Weight, sourceRow.Comment, sourceRow.Gang)
          total += sourceRow.Weight
        Else
          ' On a duplicate, only Amount is summed. Unit, Weight, Comment and Gang keep the values
          ' from the first row added, while the returned total still counts every row's Weight.
          row.Amount += sourceRow.Amount
          total += sourceRow.Weight
        End If
      End If
    Next

    Return total
  End Function

  ''' <summary>
  ''' Draws one day's table covering dinner and supper of day plus breakfast of the following date,
  ''' and returns the summed Weight of those three meals for the whole group. The table has maxRow +
  ''' 4 rows: a day header, meal titles, maxRow product rows, per-meal weights and a total ration
  ''' row.
  ''' </summary>
  Private Function PrintDayReport(ByVal day As Date) As Double
    Dim i As Integer, count As Long
    Dim strFilter As String, strComm As String, strSutki As String

    Dim maxRow As Long = 0 'Максимальное кол-во строк в продуктах за весь день
    Dim row As DataRowView = Nothing
    Dim meal As String
    Dim rowsCount As Long = 0 'Кол-во строк в продуктах за текущий приём пищи

    Dim rs As BindingSource = New BindingSource(Rasklad.Report, Rasklad.Report.tblPrintRasklad.ToString)
    rs.Sort = "Product"

    ' Each meal's row count is checked so the product area is as tall as the longest of the three
    ' meals. For example, counts of 5, 7 and 4 give maxRow 7 and a table of 11 rows.
    rs.Filter = "Date = '" & day.ToShortDateString & "' AND Meal = 'dinner'"
    count = rs.Count
    If count > maxRow Then maxRow = count
    rs.Filter = "Date = '" & day.ToShortDateString & "' AND Meal = 'supper'"
    count = rs.Count
    If count > maxRow Then maxRow = count
    rs.Filter = "Date = '" & day.AddDays(1).ToShortDateString & "' AND Meal = 'breakfast'"
    count = rs.Count
    If count > maxRow Then maxRow = count

    Report.SetFontSize(MainFontSize)
    Report.InsertTable(maxRow + 4, 6)
    Report.UnionCells(4)
    Report.DesignSelectionCells(clsWord.Border.Left, clsWord.StyleLine.BigLeft, clsWord.SizeLine.Big)
    Report.DesignSelectionCells(clsWord.Border.Top, clsWord.StyleLine.BigLeft, clsWord.SizeLine.Big)
    Report.DesignSelectionCells(clsWord.Border.Bottom, clsWord.StyleLine.Dot, clsWord.SizeLine.Small)
    Report.DesignSelectionCells(clsWord.Border.Right, clsWord.StyleLine.None, clsWord.SizeLine.Small)
    Report.SetCellsColor(HeadColor)

    ' The day is looked up first by its own date, then by the previous date, then by the next
    ' date. If all three lookups return Nothing, the Comment access below throws and
    ' PrintRaskladReport's Catch reports it.
    Dim tableDayComment As Zavpit.Day = Rasklad.FindByTag(day)

    If tableDayComment Is Nothing Then
      tableDayComment = Rasklad.FindByTag(day.AddDays(-1))
      If tableDayComment Is Nothing Then tableDayComment = Rasklad.FindByTag(day.AddDays(1))
    End If

    strSutki = ""
    strComm = ""

    If Not String.IsNullOrEmpty(tableDayComment.Comment.Trim) Then
      strComm = tableDayComment.Comment.Trim & "."
    End If

    ' The duty gang line appears only for the combined report (Smen 0 or less), and it uses the
    ' gang assigned to this day's dinner.
    If Smen <= 0 Then
      Dim rs1 As dbZavpit.DataSetZavpit.tblGangsRow = Gang.GetRow(Rasklad.Data, tableDayComment.GetGangNumber(Repast.Dinner))

      Dim strGangEx As String = ""
      ' AndAlso keeps Trim from running when Comment is empty. For a string, comparing with
      ' Nothing treats Nothing and the empty string as equal.
      If rs1.Comment <> Nothing AndAlso rs1.Comment.Trim() <> "" Then strGangEx = " (" & rs1.Comment.Trim() & ")"

      strSutki = strSutki & "Дежурная смена №" & rs1.Number & strGangEx & ". "
    End If

    strSutki = strSutki & strComm
    Report.SetAlign("Left")
    Report.SetFontSize(MainFontSize - 2)
    Report.Bold = True
    Report.InsertText(strSutki)
    Report.MoveRightCell(1)
    Report.UnionCells(2)

    Report.DesignSelectionCells(clsWord.Border.Right, clsWord.StyleLine.BigRight, clsWord.SizeLine.Big)
    Report.DesignSelectionCells(clsWord.Border.Top, clsWord.StyleLine.BigLeft, clsWord.SizeLine.Big)
    Report.DesignSelectionCells(clsWord.Border.Bottom, clsWord.StyleLine.Dot, clsWord.SizeLine.Small)
    Report.DesignSelectionCells(clsWord.Border.Left, clsWord.StyleLine.None, clsWord.SizeLine.Small)
    Report.SetCellsColor(HeadColor)

    Report.SetAlign("Right")
    Report.SetFontSize(MainFontSize - 2)
    Report.Bold = True
    Report.Italic = True
    ' DayOfWeek.ToString writes the enum name in English, whatever the current culture.
    Report.InsertText(tableDayComment.DayDate.DayOfWeek.ToString)
    Report.Move("Down")
    Report.MoveLeftCell(5)
    Report.SetFontSize(MainFontSize)
    Report.UnionCells(2)
    Report.DesignSelectionCells(clsWord.Border.Left, clsWord.StyleLine.BigLeft, clsWord.SizeLine.Big)
    Report.DesignSelectionCells(clsWord.Border.Right, clsWord.StyleLine.BigDouble, clsWord.SizeLine.Big)
    Report.DesignSelectionCells(clsWord.Border.Bottom, clsWord.StyleLine.Singl, clsWord.SizeLine.Small)
    Report.Move("right")
    Report.UnionCells(2)
    Report.DesignSelectionCells(clsWord.Border.Right, clsWord.StyleLine.BigDouble, clsWord.SizeLine.Big)
    Report.DesignSelectionCells(clsWord.Border.Bottom, clsWord.StyleLine.Singl, clsWord.SizeLine.Small)
    Report.Move("right")
    Report.UnionCells(2)
    Report.DesignSelectionCells(clsWord.Border.Right, clsWord.StyleLine.BigRight, clsWord.SizeLine.Big)
    Report.DesignSelectionCells(clsWord.Border.Bottom, clsWord.StyleLine.Singl, clsWord.SizeLine.Small)
    ' Three cell moves left return from the third merged pair to the first, so the meal titles are
    ' written left to right.
    Report.Move("left") : Report.Move("left") : Report.Move("left")
    Report.Bold = True
    Report.SetFontSize(MainFontSize)
    Report.InsertText("Обед   " + day.ToShortDateString)
    Report.SetAlign("Left")
    Report.SetCellsColor(HeadColor)
    Report.SetTableAlign("Center")

    Report.Move("right")
    Report.Bold = True
    Report.SetFontSize(MainFontSize)
    Report.InsertText("Ужин  " + day.ToShortDateString)
    Report.SetAlign("Left")
    Report.SetCellsColor(HeadColor)

    Report.Move("right")
    Report.Bold = True
    Report.SetFontSize(MainFontSize)
    Report.InsertText("Завтрак  " + day.AddDays(1).ToShortDateString)
    Report.SetAlign("Left")
    Report.SetCellsColor(HeadColor)

    Report.Move("down")
    ' Five moves left bring the cursor back to column 1 of the first product row after the titles
    ' were written in the merged cells of row 2.
    Report.Move("left") : Report.Move("left") : Report.Move("left") : Report.Move("left") : Report.Move("left")

    ' Each pass fills one meal's two columns from top to bottom: a product name cell and an amount
    ' plus unit cell. The right border of the second cell is heavier, separating the meals and
    ' closing the table edge.
    For j As Integer = 1 To 3
      Select Case j
        Case 1
          meal = "dinner"
          rs.Filter = "Date = '" & day.ToShortDateString & "' AND Meal = '" & meal & "'"
        Case 2
          meal = "supper"
          rs.Filter = "Date = '" & day.ToShortDateString & "' AND Meal = '" & meal & "'"
        Case 3
          meal = "breakfast"
          rs.Filter = "Date = '" & day.AddDays(1).ToShortDateString & "' AND Meal = '" & meal & "'"
      End Select
      rowsCount = rs.Count

      ' The loop always runs maxRow times, even for a shorter meal, so the border styling reaches
      ' every row. Rows past rowsCount keep their empty cells.
      For i = 0 To maxRow - 1
        If i < rowsCount Then
          row = rs(i)
        End If

        Select Case j
          Case 1
            Report.DesignSelectionCells(clsWord.Border.Top, clsWord.StyleLine.Dot, clsWord.SizeLine.Small)
            Report.DesignSelectionCells(clsWord.Border.Left, clsWord.StyleLine.BigLeft, clsWord.SizeLine.Big)
            Report.DesignSelectionCells(clsWord.Border.Bottom, clsWord.StyleLine.Dot, clsWord.SizeLine.Small)
            Report.DesignSelectionCells(clsWord.Border.Right, clsWord.StyleLine.Dot, clsWord.SizeLine.Small)
            Report.MoveRightCell(1)
            Report.DesignSelectionCells(clsWord.Border.Top, clsWord.StyleLine.Dot, clsWord.SizeLine.Small)
            Report.DesignSelectionCells(clsWord.Border.Right, clsWord.StyleLine.BigDouble, clsWord.SizeLine.Big)
            Report.DesignSelectionCells(clsWord.Border.Bottom, clsWord.StyleLine.Dot, clsWord.SizeLine.Small)
            Report.MoveLeftCell(1)

          Case 2
            Report.DesignSelectionCells(clsWord.Border.Top, clsWord.StyleLine.Dot, clsWord.SizeLine.Small)
            Report.DesignSelectionCells(clsWord.Border.Right, clsWord.StyleLine.Dot, clsWord.SizeLine.Small)
            Report.DesignSelectionCells(clsWord.Border.Bottom, clsWord.StyleLine.Dot, clsWord.SizeLine.Small)
            Report.MoveRightCell(1)
            Report.DesignSelectionCells(clsWord.Border.Top, clsWord.StyleLine.Dot, clsWord.SizeLine.Small)
            Report.DesignSelectionCells(clsWord.Border.Right, clsWord.StyleLine.BigDouble, clsWord.SizeLine.Big)
            Report.DesignSelectionCells(clsWord.Border.Bottom, clsWord.StyleLine.Dot, clsWord.SizeLine.Small)
            Report.MoveLeftCell(1)

          Case 3
            Report.DesignSelectionCells(clsWord.Border.Top, clsWord.StyleLine.Dot, clsWord.SizeLine.Small)
            Report.DesignSelectionCells(clsWord.Border.Right, clsWord.StyleLine.Dot, clsWord.SizeLine.Small)
            Report.DesignSelectionCells(clsWord.Border.Bottom, clsWord.StyleLine.Dot, clsWord.SizeLine.Small)
            Report.MoveRightCell(1)
            Report.DesignSelectionCells(clsWord.Border.Top, clsWord.StyleLine.Dot, clsWord.SizeLine.Small)
            Report.DesignSelectionCells(clsWord.Border.Right, clsWord.StyleLine.BigRight, clsWord.SizeLine.Big)
            Report.DesignSelectionCells(clsWord.Border.Bottom, clsWord.StyleLine.Dot, clsWord.SizeLine.Small)
            Report.MoveLeftCell(1)

        End Select

        ' After writing, the cursor moves down and left, back to the meal's first column. An empty
        ' row only moves down, because the cursor never left that column.
        If i < rowsCount Then

          Report.SetAlign("Left")
          Report.InsertText(row("Product").ToString)
          Report.Move("right")
          Report.SetAlign("Right")
          Report.InsertText(row("Amount").ToString & " " & row("Unit").ToString)
          Report.Move("down")
          Report.Move("left")
        Else
          Report.Move("down")
        End If
      Next

      ' For dinner and supper the cursor climbs maxRow rows back to the first product row and
      ' shifts two cells right into the next meal's columns. After breakfast it moves four cells
      ' left to column 1 of the weight row.
      If j < 3 Then
        For i = 1 To maxRow
          Report.Move("up")
        Next i

        Report.MoveRightCell(2)
      Else
        Report.MoveLeftCell(4)
      End If
    Next
    Report.UnionCells(2)
    Report.DesignSelectionCells(clsWord.Border.Left, clsWord.StyleLine.BigLeft, clsWord.SizeLine.Big)
    Report.DesignSelectionCells(clsWord.Border.Top, clsWord.StyleLine.BigDouble, clsWord.SizeLine.Big)
    Report.DesignSelectionCells(clsWord.Border.Right, clsWord.StyleLine.BigDouble, clsWord.SizeLine.Big)
    Report.DesignSelectionCells(clsWord.Border.Bottom, clsWord.StyleLine.Singl, clsWord.SizeLine.Small)
    Report.SetFontSize(MainFontSize - 2)
    ' Per-person meal weight is the summed Weight divided by intCountPeople and rounded to whole
    ' grams. For example, 4200 over 6 people prints 700.
    Report.InsertText("Удельный вес обеда  " & Math.Round(GetVes(rs, "Date = '" & day.ToShortDateString & "' AND Meal = 'dinner'") / intCountPeople, 0) & " гр")
    Report.SetAlign("Right")
    Report.SetCellsColor(SummarySubColor)
    Report.MoveRightCell(1)
    Report.UnionCells(2)
    Report.DesignSelectionCells(clsWord.Border.Top, clsWord.StyleLine.BigDouble, clsWord.SizeLine.Big)
    Report.DesignSelectionCells(clsWord.Border.Right, clsWord.StyleLine.BigDouble, clsWord.SizeLine.Big)
    Report.DesignSelectionCells(clsWord.Border.Bottom, clsWord.StyleLine.Singl, clsWord.SizeLine.Small)
    Report.SetFontSize(MainFontSize - 2)
    Report.InsertText("Удельный вес ужина  " & Math.Round(GetVes(rs, "Date = '" & day.ToShortDateString & "' AND Meal = 'supper'") / intCountPeople, 0) & " гр")
    Report.SetAlign("Right")
    Report.SetCellsColor(SummarySubColor)
    Report.MoveRightCell(1)
    Report.UnionCells(2)
    Report.DesignSelectionCells(clsWord.Border.Top, clsWord.StyleLine.BigDouble, clsWord.SizeLine.Big)
    Report.DesignSelectionCells(clsWord.Border.Right, clsWord.StyleLine.BigRight, clsWord.SizeLine.Big)
    Report.DesignSelectionCells(clsWord.Border.Bottom, clsWord.StyleLine.Singl, clsWord.SizeLine.Small)
    Report.SetFontSize(MainFontSize - 2)
    Report.InsertText("Удельный вес завтрака  " & Math.Round(GetVes(rs, "Date = '" & day.AddDays(1).ToShortDateString & "' AND Meal = 'breakfast'") / intCountPeople, 0) & " гр")
    Report.SetAlign("Right")
    Report.SetCellsColor(SummarySubColor)
    Report.MoveRightCell(1)
    Report.UnionCells(6)
    Report.DesignSelectionCells(clsWord.Border.Left, clsWord.StyleLine.BigLeft, clsWord.SizeLine.Big)
    Report.DesignSelectionCells(clsWord.Border.Right, clsWord.StyleLine.BigRight, clsWord.SizeLine.Big)
    Report.DesignSelectionCells(clsWord.Border.Bottom, clsWord.StyleLine.BigRight, clsWord.SizeLine.Big)

    Report.Bold = True
    Report.SetFontSize(MainFontSize - 2)
    ' This filter is the union of the three meal filters above, so the ration weight equals the
    ' sum of the three meal weights before division.
    strFilter = "(Date = '" & day.AddDays(1).ToShortDateString & "' AND Meal = 'breakfast') OR (Date = '" & day.ToShortDateString & "' AND Meal = 'supper') OR (Date = '" & day.ToShortDateString & "' AND Meal = 'dinner')"
    Report.InsertText("Удельный вес рациона  " & Math.Round(GetVes(rs, strFilter) / intCountPeople, 0) & " гр")
    Report.SetAlign("Right")
    Report.SetCellsColor(SummarySubColor)
    Report.Move("down")
    Report.SetFontSize(MainFontSize / 3)
    Report.Enter()

    ' GetVes runs again because the value returned is the group total, not the per-person figure
    ' printed above. It also leaves rs filtered to this union.
    Return GetVes(rs, strFilter)
  End Function

  ''' <summary>
  ''' Writes a borderless, full-width 2×2 table with the per-person weight and the total weight for
  ''' the whole trip. The first column takes 85% of the width so the values sit at the right.
  ''' </summary>
  Private Sub PrintSummary(ByVal totalWeight As Double)
    Report.SetFontSize(MainFontSize)
    Report.InsertTable(2, 2)
    Report.SetWidthTableInPercents(100)
    Report.SetTableBorderStyle(WdLineStyle.wdLineStyleNone)
    Report.SetWidthTableColumnInPercents(1, 85.0#)
    Report.Bold = True
    Report.SetFontSize(MainFontSize)
    Report.InsertText("Удельный вес:")
    Report.SetTableAlign("Center")
    Report.SetAlign("Right")
    Report.Move("right")
    Report.Bold = True

    ' Math.Round without digits rounds to a whole number, sending midpoints to the nearest even
    ' value. For example, 25200 g over 6 people prints 4200 гр.
    Report.InsertText(Math.Round(totalWeight / intCountPeople).ToString & " гр")
    Report.SetAlign("Right")
    Report.Move("down")
    Report.Move("left")
    Report.Bold = True
    Report.InsertText("Общий вес:")
    Report.SetAlign("Right")
    Report.Move("right")
    Report.Bold = True

    Report.InsertText(Math.Round(totalWeight).ToString & " гр")
    Report.SetAlign("Right")
    Report.SetTableBackgroundColor(SummaryColor)
    Report.Move("down")
  End Sub

  ''' <summary>
  ''' Calls PrintDayReport for each row of tblDaysRasklad in date order, adds up the group weight
  ''' each call returns, and closes with PrintSummary.
  ''' </summary>
  Public Sub PrintRaskladReport()
    Try
      Dim totalWeight As Double
      RaiseEvent OnDeel(0)
      Dim table As BindingSource = New BindingSource(Rasklad.Report, Rasklad.Report.tblDaysRasklad.ToString)
      table.Sort = "Date"
      totalWeight = 0
      For i As Integer = 0 To table.Count - 1
        Dim drv As DataRowView = table(i)
        ' The Date column value is converted to Date for PrintDayReport. Each day's table also
        ' holds the following date's breakfast.
        totalWeight += PrintDayReport(drv("Date"))
        RaiseEvent OnDeel(CInt(i * 100 / table.Count))
      Next
      PrintSummary(totalWeight)
      RaiseEvent OnDeel(100)
      RaiseEvent OnMessage("Экспорт отчёта успешно завершён.")
    Catch e As Exception
      RaiseEvent OnError(e)
    End Try
  End Sub

  ''' <summary>
  ''' Sums the Weight column over the rows matching filter. The filter stays set on table
  ''' afterwards, so callers that reuse the same BindingSource must reapply their own filter.
  ''' </summary>
  Private Function GetVes(ByRef table As BindingSource, ByRef filter As String) As Double
    Dim j As Integer
    Dim total As Double = 0

    With table
      table.Filter = filter
      For j = 0 To table.Count - 1
        Dim row As DataRowView = table(j)
        ' Each Weight value is converted to Double when added; a DBNull weight makes this
        ' conversion throw.
        total += row("Weight")
      Next j
    End With

    Return total
  End Function


End Class
