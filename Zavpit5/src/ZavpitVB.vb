''' <summary>
''' Loads a saved seating file into the shared state of GlobalModule: the period and crew values,
''' the product Catalog, the menu list MenuDayList and the day list in Raskladka. ReadRasklad opens
''' the file only to check its first line, closes it, and calls ReadRaskladV with a numeric version;
''' an unknown header shows a message and changes nothing. ReadRaskladV reopens the file and reads
''' it strictly in order, so each read must match the file layout. The version number decides which
''' extra fields are present: 3.1 adds separator fields, 4.0 changes menu names and adds days, 5.0
''' adds two fields per product.
''' </summary>
Public Class ZavpitVB
    Function NewRasklad()
        Raskladka = New clsRasklad
    End Function

    Public Sub ReadRasklad(ByVal strFileRasklad As String)
        'выполняется чтение рассадки
        'входной параметр - имя файла рассадки
        'инициализируем временные объекты
        Dim v As Object     'строка из файла
        Dim intFile As Integer

        ' An empty name returns at once, without opening any file.
        If strFileRasklad <> "" Then
            intFile = FreeFile()
            FileOpen(intFile, strFileRasklad, OpenMode.Input)

            ' The first line must match one of the header strings below exactly, character for
            ' character.
            v = LineInput(intFile)

            'проверяем версию рассадки
            Select Case v
                ' Each known header closes this handle before ReadRaskladV reopens the file from
                ' the start, so it is never open twice; a header for 4.0 passes 4.0, which turns
                ' on the 3.1 and 4.0 branches but not the 5.0 product fields.
                Case "Завпит 3.1"
                    FileClose(intFile)
                    Call ReadRaskladV(strFileRasklad, 3.1)

                Case "Завпит 3.0"
                    FileClose(intFile)
                    Call ReadRaskladV(strFileRasklad, 3.0)

                Case "Завпит 4.0"
                    FileClose(intFile)
                    Call ReadRaskladV(strFileRasklad, 4.0)

                Case "Завпит 5.0"
                    FileClose(intFile)
                    Call ReadRaskladV(strFileRasklad, 5.0)

                ' The file is closed and no shared value has been touched yet.
                Case Else
                    'неизвестная версия завпита
                    MsgBox("Файл соответствует версии " & v & _
                           ", которая не поддерживается! Возможно вам необходимо обновить версию '" & _
                           Version & "'.", , "Ошибка!")
                    FileClose(intFile)
                    Exit Sub
            End Select
        End If

    End Sub

    ''' <summary>
    ''' All fields are positional, so one read too many or too few shifts every later value; with no
    ''' Catch, a failed conversion goes to the caller after Finally closes the file, and globals
    ''' already set keep their new values.
    ''' </summary>
    Private Sub ReadRaskladV(ByVal strFileRasklad As String, _
                             ByVal strVersion As Double)
        'считываем рассадку по версиям завпита
        Dim v As Object, i As Integer, j As Integer, intFile As Integer
        Dim intItem As Integer, intProduct As Integer
        Dim strNorma As String, strName As String
        Dim strProduct As String, strEdIzm As String
        Dim dblExtra As Double, intExtra As Integer
        Dim MenuOfDay As New clsMenuOfDay
        Dim strText As String
        Dim k As Integer
        Dim intCount As Integer
        Dim Trapeza As New clsTrapeza


        If strFileRasklad <> "" Then
            intFile = FreeFile()
            FileOpen(intFile, strFileRasklad, OpenMode.Input)
            ' A field that fails to convert still closes the file.
            Try

            ' This first line is the header that ReadRasklad already checked.
            v = LineInput(intFile)

            'считываем версию
            v = LineInput(intFile)

            'читаем блок 'Период'
            Input(intFile, strDiffRasklad)

            ' From 3.1 on, an extra field that is read and thrown away sits between every two
            ' values of the period and crew blocks; 3.0 files have the values back to back.
            If strVersion >= 3.1 Then
                Input(intFile, v)
            End If
            Input(intFile, v)
            dateBegin = CDate(v)
            If strVersion >= 3.1 Then
                Input(intFile, v)
            End If
            Input(intFile, v)
            dateEnd = CDate(v)
            If strVersion >= 3.1 Then
                Input(intFile, v)
            End If
            Input(intFile, v)
            intCountDay = CInt(v)
            If strVersion >= 3.1 Then
                Input(intFile, v)
            End If

            ' Raskladka is reset here, after the period block; the addDay calls at the end fill it
            ' again.
            Raskladka.InitRasklad()
            Raskladka.ClearRasklad()

            '.Включен в рассадку
            Input(intFile, v)
            intCountPeople = CInt(v)
            If strVersion >= 3.1 Then
                Input(intFile, v)
            End If
            'входит в состав
            Input(intFile, v)
            intCountSmen = CInt(v)
            If strVersion >= 3.1 Then
                Input(intFile, v)
            End If
            'длительность рассадки
            Input(intFile, v)
            intPeriod = CInt(v)
            'удалим старое меню
            MenuDayList.DelMenu(1)
            MenuDayList.AddMenu(1, " ")

            If strVersion >= 3.1 Then
                Input(intFile, v)
            End If
            'начало рассадки
            Input(intFile, v)
            beginRaskladTrapeza = CInt(v)
            'конец рассадки
            If strVersion >= 3.1 Then
                Input(intFile, v)
            End If
            Input(intFile, v)
            endRaskladTrapeza = CInt(v)
            If strVersion >= 3.1 Then
                Input(intFile, v)
            End If
            Input(intFile, v)
            dateBeginFlag = CBool(v)
            If strVersion >= 3.1 Then
                Input(intFile, v)
            End If
            Input(intFile, v)
            dateEndFlag = CBool(v)
            If strVersion >= 3.1 Then
                Input(intFile, v)
            End If
            'читаем список используемых продуктов
            v = LineInput(intFile)
            v = LineInput(intFile)

            'сбросим список продуктов
            Catalog.DelAllProduct()

            'количество продуктов в каталоге
            Input(intFile, v)
            intCount = CInt(v)


            If strVersion >= 3.1 Then
                v = LineInput(intFile)
            End If

            ' A count of zero or less skips the loop and leaves the Catalog empty.
            If intCount > 0 Then
                For intItem = 1 To intCount
                    ' A product record is a leading line, then name, unit and norm, then from 5.0
                    ' a Double and an Integer, then a trailing line; older files get 0 and 1 for
                    ' these two.
                    v = LineInput(intFile)
                    'название продукта
                    strText = LineInput(intFile)
                    strProduct = strText
                    'ед измерения
                    strText = LineInput(intFile)
                    strEdIzm = strText
                    'норма выдачи
                    strText = LineInput(intFile)
                    strNorma = strText

                    dblExtra = 0
                    intExtra = 1
                    If strVersion >= 5.0 Then
                        strText = LineInput(intFile)
                        dblExtra = CDbl(strText)
                        strText = LineInput(intFile)
                        intExtra = CInt(strText)
                    End If

                    Catalog.AddProduct(strProduct, strNorma, strEdIzm, dblExtra, intExtra)
                    v = LineInput(intFile)
                Next
            End If

            'читаем входное меню
            v = LineInput(intFile)
            'количество меню
            v = LineInput(intFile)
            ' The menu count is read as a field, after one skipped line.
            Input(intFile, v)
            intCount = CInt(v)

            If strVersion >= 3.1 Then
                v = LineInput(intFile)
            End If

            If intCount > 0 Then
                'количество трапез для передачи текста
                For i = 1 To intCount

                    ' From 4.0, the name is the trimmed text after the first comma: "3, Breakfast"
                    ' has j = 1, so Substring(2, 10) and Trim give "Breakfast"; with no comma, j =
                    ' -1 keeps the whole line; with nothing after the comma, the whole line is
                    ' used.
                    If strVersion >= 4.0 Then
                        strText = LineInput(intFile)
                        j = strText.IndexOf(",")
                        strName = strText.Substring(j + 1, strText.ToString.Length - j - 1)
                        strName = Trim(strName)
                        If strName.Length = 0 Then
                            strName = strText
                        End If
                    Else
                        'название трапезы
                        strText = LineInput(intFile)
                        strName = strText
                    End If

                    ' Every menu has three meal blocks, numbered 1 to 3. Each one has a skipped
                    ' line, a product count, from 3.1 one more line, one product number per line
                    ' and a trailing line. The same Trapeza and MenuOfDay objects serve all meals
                    ' and menus, and Trapeza is cleared at the start of each pass.
                    For intItem = 1 To 3
                        'сбросим список входных продуктов
                        Trapeza.DelAllProduct()
                        k = Trapeza.GetCountProduct()

                        'количество входных продуктов
                        v = LineInput(intFile)
                        Input(intFile, v)
                        k = CInt(v)

                        If strVersion >= 3.1 Then
                            v = LineInput(intFile)
                        End If

                        If k > 0 Then
                            'список входных продуктов
                            For intProduct = 1 To k
                                v = LineInput(intFile)
                                'номер входного продукта
                                j = CInt(v)
                                Trapeza.AddProduct(j, -1)
                            Next
                        End If
                        k = Trapeza.GetCountProduct()

                        'записываем в меню трапеза с настроенным списком продуктов
                        MenuOfDay.SetTrapeza(Trapeza, intItem)

                        v = LineInput(intFile)       'FALSE
                    Next


                    'добавляем меню по умолчанию
                    MenuDayList.SetMenu(MenuOfDay, i, strName)

                Next
            End If

            ' Only 4.0 and later files with a positive day count have this block: one leading
            ' line, exactly intCountDay day lines and one trailing line.
            If intCountDay > 0 And strVersion >= 4.0 Then
                'впервые рассадка !
                v = LineInput(intFile)
                'есть дата - читаем её !
                For i = 1 To intCountDay
                    v = LineInput(intFile)
                    ' Val reads the leading number and gives 0 for text that is not a number, so a
                    ' bad day line adds 0 instead of throwing as CInt does.
                    Raskladka.addDay(CInt(Val(v)), i)
                Next

                v = LineInput(intFile)
            End If

            Finally
                ' Runs on success and on exception, so the handle is released either way.
                FileClose(intFile)
            End Try
        End If

    End Sub

End Class
