' The library keeps the loaded plan in GlobalModule, so its tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The test file is built line by line in the layout of each version. Each test reads it into the
''' shared globals and checks what was loaded.
''' </summary>
Public Class OldPlanFileTests
    ''' <summary>
    ''' A plan file in the layout ReadRaskladV reads: 25 people, 3 days, 2 shifts; products Гречка
    ''' (80 гр, 80 g, ratio 1) and Тушёнка (1 шт, 325 g, one tin for 4 people); menu 1 has Гречка
    ''' for breakfast and both for dinner, menu 2 Тушёнка for breakfast and Гречка for supper; the
    ''' days take menus 1, 2, 1.
    ''' </summary>
    Friend Shared Function WritePlan(version As String) As String
        ' Parsed with the invariant culture so "3.1" reads the same on any system locale.
        Dim v = Double.Parse(version, Globalization.CultureInfo.InvariantCulture)
        ' From 3.1 a label stands before each of the first values, and after each count.
        Dim label = If(v >= 3.1, """поле"",", "")
        Dim after = If(v >= 3.1, ",""поле""", "")
        ' A header with the version, the version again, then the quoted plan name.
        Dim lines As New List(Of String) From {"Завпит " & version, version, """Поход"""}
        ' The first two values are the start and end dates; 3, 25 and 2 come back as days, people
        ' and shifts.
        For Each value In {"2026-07-01", "2026-07-03", "3", "25", "2", "3", "1", "9", "#TRUE#", "#FALSE#"}
            lines.Add(label & value)
        Next
        If v >= 3.1 Then lines.Add("""Продукты""")
        ' "2" is the number of catalog products that follow.
        lines.AddRange({"Каталог", "---", "2" & after})
        lines.AddRange({"[1]", "Гречка", "гр", "80"})
        ' Weight and ratio exist only from 5.0. Older files load with weight 0 and ratio 1.
        If v >= 5.0 Then lines.AddRange({"80", "1"})
        lines.AddRange({"FALSE", "[2]", "Тушёнка", "шт", "1"})
        If v >= 5.0 Then lines.AddRange({"325", "4"})
        lines.AddRange({"FALSE", "Меню", "---", "2" & after})
        ' Each menu is its name line, then breakfast, dinner and supper as space-separated product
        ' numbers. An empty string gives a meal with a count of 0 and no products.
        For Each menu In {({"1, Первый день", "1", "1 2", ""}), ({"2, Второй день", "2", "", "1"})}
            lines.Add(menu(0))
            For Each meal In menu.Skip(1)
                Dim products = meal.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                lines.Add("Трапеза")
                lines.Add(products.Length & after)
                lines.AddRange(products)
                lines.Add("FALSE")
            Next
        Next
        ' The day schedule exists only from 4.0. Before that, day 0 reads as menu 0.
        If v >= 4.0 Then lines.AddRange({"Раскладка", "1", "2", "1", "END"})
        Dim file = IO.Path.GetTempFileName()
        IO.File.WriteAllText(file, String.Join(vbCrLf, lines) & vbCrLf)
        Return file
    End Function

    <Fact>
    Public Sub ReadsPlanFileOfVersion5()
        Dim file = WritePlan("5.0")
        Call New ZavpitVB().ReadRasklad(file)

        Assert.Equal("Поход", strDiffRasklad)
        Assert.Equal(New Date(2026, 7, 1), dateBegin)
        Assert.Equal({3, 25, 2}, {intCountDay, intCountPeople, intCountSmen})
        Assert.Equal(2, Catalog.size)
        ' Catalog numbers start at 1, while the Raskladka days below start at 0.
        Dim tin = Catalog(2)
        Assert.Equal({"Тушёнка", "шт"}, {tin.Name, tin.Unit})
        Assert.Equal({1.0, 325.0, 4.0}, {tin.Norma, tin.ves, tin.ratioProduct})
        Assert.Equal(2, MenuDayList.size)
        Assert.Equal("Второй день", MenuDayList.GetMenu(2).nameMenuOfDay)
        Assert.Equal(2, MenuDayList.GetMenu(1).GetTrapeza(2).GetCountProduct())
        Assert.Equal({1, 2, 1}, {Raskladka.GetMenu(0), Raskladka.GetMenu(1), Raskladka.GetMenu(2)})
        ' Only has to run without throwing.
        Raskladka.ViewRasklad(0, 1)
    End Sub

    <Fact>
    Public Sub OlderVersionsHaveNoWeightsNorDayList()
        Call New ZavpitVB().ReadRasklad(WritePlan("3.0"))
        Assert.Equal({0.0, 1.0}, {Catalog(1).ves, Catalog(1).ratioProduct})
        ' Below 4.0 the whole name line, with its number, becomes the menu name; from 4.0 only the
        ' text after "1, " is kept.
        Assert.Equal("1, Первый день", MenuDayList.GetMenu(1).nameMenuOfDay)
        Assert.Equal(0, Raskladka.GetMenu(0))

        Call New ZavpitVB().ReadRasklad(WritePlan("3.1"))
        Assert.Equal("1, Первый день", MenuDayList.GetMenu(1).nameMenuOfDay)

        Call New ZavpitVB().ReadRasklad(WritePlan("4.0"))
        Assert.Equal("Первый день", MenuDayList.GetMenu(1).nameMenuOfDay)
        Assert.Equal(2, Raskladka.GetMenu(1))
    End Sub

    <Fact>
    Public Sub RefusesUnknownVersionAndKeepsPlan()
        Call New ZavpitVB().ReadRasklad(WritePlan("5.0"))
        Dim file = WritePlan("5.0")
        ' Only the version header and the name change, so any difference after loading comes from
        ' the version check.
        IO.File.WriteAllText(file, IO.File.ReadAllText(file).Replace("Завпит 5.0", "Завпит 6.0").Replace("Поход", "Другой"))

        Dim message = DialogText(Sub() Call New ZavpitVB().ReadRasklad(file))

        Assert.Contains("Ошибка!", message)
        Assert.Equal("Поход", strDiffRasklad)
        Assert.Equal("Гречка", Catalog(1).Name)
        ' The file was closed: it can be read again.
        Call New ZavpitVB().ReadRasklad(WritePlan("5.0"))
    End Sub

    ''' <summary>Runs the action, closing the message box it shows; returns the box's title.</summary>
    Friend Shared Function DialogText(action As Action) As String
        Dim text = ""
        ' A Windows Forms timer ticks through the message loop, which keeps running while the
        ' modal box is shown. It closes open forms every 200 ms and collects their titles.
        Dim timer As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                ' Copied to an array first, because closing a form changes OpenForms while it is
                ' being walked.
                For Each form As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToArray()
                    text &= form.Text
                    form.Close()
                Next
            End Sub
        timer.Start()
        action()
        timer.Stop()
        Return text
    End Function

    <Fact>
    Public Sub WeightsOfMenusUseGroupRatio()
        Call New ZavpitVB().ReadRasklad(WritePlan("5.0"))
        ' Dinner: 80 g × 25 people + 325 g × 7 tins (25 people in fours, rounded up).
        Assert.Equal(2000 + 2275, MenuDayList.GetMenu(1).GetTrapeza(2).GetVes())
        ' Menu 1 adds breakfast (Гречка, 80 × 25 = 2000) to this dinner; its supper is empty.
        Assert.Equal(2000 + 4275, MenuDayList.GetMenu(1).GetVes())
        ' With no people, every weight comes out 0.
        intCountPeople = 0
        Assert.Equal(0, MenuDayList.GetMenu(1).GetVes())
    End Sub

    <Fact>
    Public Sub EditsOfMenusRenumberTheSchedule()
        Dim list As New clsMenuList()
        list.AddMenu(1, "А") : list.AddMenu(2, "Б") : list.AddMenu(3, "В")
        Dim menu As New clsMenuOfDay()
        Dim meal As New clsTrapeza()
        meal.AddProduct(5)
        For i = 1 To 3
            menu.SetTrapeza(meal, i)
        Next
        list.SetMenu(menu, 2, "Новое")
        Assert.Equal({"А", "Новое", "В"}, {1, 2, 3}.Select(Function(i) list.GetMenu(i).nameMenuOfDay))
        Assert.Equal(5, list.GetMenu(2).GetTrapeza(3).GetIndexProduct(1))
        ' Position 5 is past the three menus, so the menu is added as number 4 with the name "День
        ' 4".
        list.SetMenu(menu, 5)
        Assert.Equal("День  4", list.GetMenu(4).nameMenuOfDay)
        ' Deleting menu 1 moves the later menus down by one.
        list.DelMenu(1)
        Assert.Equal("Новое", list.GetMenu(1).nameMenuOfDay)
        list.AddMenu(4, "Пустое")
        list.SetMenu(list.GetMenu(4), 4, "Пустое")
        Assert.Equal(0, list.GetMenu(4).GetVes())

        ' The schedule is sized from the global day count, so the count is restored in Finally for
        ' the other tests.
        Dim before = intCountDay
        Try
            intCountDay = 4
            Dim schedule As New clsRasklad()
            schedule.InitRasklad()
            For Each n In {1, 2, 3, 4}
                ' Days 1 to 4 get menus 1, 2, 3, 2.
                schedule.addDay({1, 2, 3, 2}(n - 1), n)
            Next
            ' Days on menu 2 drop to 0, and menu 3 is renumbered to 2, giving {1, 0, 2, 0}.
            schedule.DelMenu(2)
            Assert.Equal({1, 0, 2, 0}, {0, 1, 2, 3}.Select(Function(d) schedule.GetMenu(d)))
            intCountDay = 1
            schedule.InitRasklad()
            schedule.addDay(2, 1)
            schedule.DelMenu(1)
            ' Deleting menu 1 renumbers the day's menu 2 to 1.
            Assert.Equal(1, schedule.GetMenu(0))
        Finally
            intCountDay = before
        End Try
    End Sub
End Class
