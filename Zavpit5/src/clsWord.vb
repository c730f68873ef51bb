' Drives Microsoft Word through COM interop to build a document step by step. OpenWord starts a
' visible Word instance and adds a blank document, and nearly every other member acts on the
' selection in that document's active window, so OpenWord must succeed first. Callers move the
' cursor with Enter, Move, MoveRightCell and the header and footer methods, then format at that
' point. The table methods work on the first table in the selection, so the cursor must lie inside
' a table, usually one made by InsertTable. Many members show a MsgBox on failure and carry on
' with Resume Next, while the rest let Word errors reach the caller.
Option Strict Off
Option Explicit On
Public Class clsWord
    ''' <summary>
    ''' Set only by OpenWord and cleared by CloseWord; before OpenWord they are Nothing, and every
    ''' other member would fail.
    ''' </summary>
    Dim objWord As Microsoft.Office.Interop.Word.Application
    Dim objDocument As Microsoft.Office.Interop.Word.Document
    ''' <summary>
    ''' Holds the last value given to Orientation, so the getter reports that string rather than
    ''' reading it back from Word.
    ''' </summary>
    Dim strOrientation As String
    ''' <summary>
    ''' Passed unchanged to Word as a border line width, which Word measures in eighths of a point,
    ''' so Small = 4 is half a point and Big = 24 is three points.
    ''' </summary>
    Public Enum SizeLine
        Small = (4)
        Big = (24)
        Thin = (2)
    End Enum

    ''' <summary>
    ''' Values match Word's border type codes for the cell sides, so DesignSelectionCells can pass
    ''' them straight to Borders.
    ''' </summary>
    Public Enum Border
        Left = (-2)
        Right = (-4)
        Top = (-1)
        Bottom = (-3)
    End Enum

    ''' <summary>
    ''' Passed unchanged to Word as line style codes; None removes the border line.
    ''' </summary>
    Public Enum StyleLine
        None = (0)
        Singl = (1)
        Dot = (2)
        BigDouble = (11)
        BigLeft = (10)
        BigRight = (9)
    End Enum

    Function OpenWord() As Boolean
        'Открытие MicroSoft Word
        On Error GoTo ErrorOpen
        ' A new Word instance is started on each call; any failure here or in the next steps jumps
        ' to ErrorOpen and the result is False.
        objWord = New Microsoft.Office.Interop.Word.ApplicationClass
        objWord.Visible = True

        'Добавляем документ
        objDocument = objWord.Documents.Add


        'Активируем объект Document
        objDocument.Activate()
        OpenWord = True
        Exit Function
ErrorOpen:
        MsgBox("Невозможно открыть приложение Word 2000 !  Error in ClassWord::OpenWord", MsgBoxStyle.OkOnly, "Ошибка!")
        OpenWord = False
        Exit Function
    End Function

    ''' <summary>
    ''' Result is True whenever both Word calls return; a Word error is not caught here and reaches
    ''' the caller.
    ''' </summary>
    Function InsertText(ByVal Str As String) As Boolean
        'Вставка и печать текста

        objDocument.ActiveWindow.Selection.InsertAfter(Str)
        objDocument.ActiveWindow.Selection.TypeText(Str)
        InsertText = True

    End Function

    ''' <summary>
    ''' Size is in points and applies to the selection and to text typed after it.
    ''' </summary>
    Sub SetFontSize(ByVal nSize As Integer)
        'Установка размера шрифта
        objDocument.ActiveWindow.Selection.Font.Size = nSize
    End Sub

    ''' <summary>
    ''' Arguments are in centimetres; CentimetersToPoints converts them, so 2 cm becomes about 56.7
    ''' points.
    ''' </summary>
    Sub SetPole(ByVal fLeftMargin As Single, ByVal fRightMargin As Single, ByVal fTopMargin As Single, ByVal fBottomMargin As Single)
        'Задание полей страницы (в см)
        objDocument.ActiveWindow.Document.PageSetup.LeftMargin = objWord.CentimetersToPoints(fLeftMargin)
        objDocument.ActiveWindow.Document.PageSetup.RightMargin = objWord.CentimetersToPoints(fRightMargin)
        objDocument.ActiveWindow.Document.PageSetup.BottomMargin = objWord.CentimetersToPoints(fBottomMargin)
        objDocument.ActiveWindow.Document.PageSetup.TopMargin = objWord.CentimetersToPoints(fTopMargin)

        'Расстояние до нижнего и  верхнего колонтитулов в см
        objDocument.ActiveWindow.Document.PageSetup.HeaderDistance = objWord.CentimetersToPoints(0.5)
        objDocument.ActiveWindow.Document.PageSetup.FooterDistance = objWord.CentimetersToPoints(0.5)

    End Sub

    ''' <summary>
    ''' Only the four exact strings below are recognised; any other value leaves the alignment as it
    ''' was.
    ''' </summary>
    Sub SetAlign(ByVal strAlign As String)
        'Установка выравнивания абсацев

        Select Case strAlign
            Case "Left" 'По левой границе 

                objDocument.ActiveWindow.Selection.ParagraphFormat.Alignment = Microsoft.Office.Interop.Word.WdParagraphAlignment.wdAlignParagraphLeft
            Case "Center" 'По центру 

                objDocument.ActiveWindow.Selection.ParagraphFormat.Alignment = Microsoft.Office.Interop.Word.WdParagraphAlignment.wdAlignParagraphCenter
            Case "Right" 'По правой границе
                objDocument.ActiveWindow.Selection.ParagraphFormat.Alignment = Microsoft.Office.Interop.Word.WdParagraphAlignment.wdAlignParagraphRight
            Case "Justify" 'По правой и левой границе
                objDocument.ActiveWindow.Selection.ParagraphFormat.Alignment = Microsoft.Office.Interop.Word.WdParagraphAlignment.wdAlignParagraphJustify
        End Select
    End Sub

    ''' <summary>
    ''' Percent width type makes 100 mean the full available width and 50 half of it.
    ''' </summary>
    Sub SetWidthTableInPercents(ByVal percents As Integer)
        'Установка ширины таблицы в процентах
        With objDocument.ActiveWindow.Selection.Tables(1)
            .PreferredWidthType = Microsoft.Office.Interop.Word.WdPreferredWidthType.wdPreferredWidthPercent
            .PreferredWidth = percents
        End With
    End Sub

    ''' <summary>
    ''' The same style goes to the outer edges and the inner grid lines, while both diagonals are
    ''' always cleared.
    ''' </summary>
    Sub SetTableBorderStyle(ByVal lineStyle As Microsoft.Office.Interop.Word.WdLineStyle)
        With objDocument.ActiveWindow.Selection.Tables(1)

            .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderLeft).LineStyle = lineStyle
            .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderRight).LineStyle = lineStyle
            .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderTop).LineStyle = lineStyle
            .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderBottom).LineStyle = lineStyle
            .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderHorizontal).LineStyle = lineStyle
            .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderVertical).LineStyle = lineStyle

            .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderDiagonalDown).LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleNone
            .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderDiagonalUp).LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleNone
        End With
    End Sub
    ''' <summary>
    ''' nColumn counts from 1, as Word's Columns collection does.
    ''' </summary>
    Sub SetWidthTableColumnInPercents(ByVal nColumn As Integer, ByVal percents As Integer)
        'Установка ширины столбца таблицы в процентах
        objDocument.ActiveWindow.Selection.Tables(1).Columns(nColumn).PreferredWidthType = Microsoft.Office.Interop.Word.WdPreferredWidthType.wdPreferredWidthPercent
        objDocument.ActiveWindow.Selection.Tables(1).Columns(nColumn).PreferredWidth = percents
    End Sub

    ''' <summary>
    ''' Shades the whole first table in the selection, not just the selected cells; SetCellsColor
    ''' does that.
    ''' </summary>
    Sub SetTableBackgroundColor(ByVal color As Microsoft.Office.Interop.Word.WdColor)
        'Задание цвета внутри таблицы

        With objDocument.ActiveWindow.Selection.Tables(1).Shading
            .BackgroundPatternColor = color
        End With
    End Sub

    ''' <summary>
    ''' Word returns the bold state as a number, and Option Strict Off turns any non-zero value into
    ''' True, so mixed bold and plain text reads as True.
    ''' </summary>
    Property Bold() As Boolean
        Get
            'Запрос на выполнение жирного цвета шрифта
            Bold = objDocument.ActiveWindow.Selection.Font.Bold
        End Get
        Set(ByVal Value As Boolean)  'Задать или отменить выполнение  жирности шрифта

            On Error GoTo ErrorBold
            objDocument.ActiveWindow.Selection.Font.Bold = Value
            Exit Property
ErrorBold:
            MsgBox("Невозможно задать свойство! Error in ClassWord::Bold ", MsgBoxStyle.OkOnly, "Ошибка!")
            ' Resume Next goes on to Exit Property, so a failure only shows the message and the
            ' bold state stays unchanged.
            Resume Next
        End Set
    End Property

    ''' <summary>
    ''' Unlike Bold, no handler here, so a Word error reaches the caller.
    ''' </summary>
    Property Italic() As Boolean
        Get
            'Запрос на выполнение курсивного шрифта
            Italic = objDocument.ActiveWindow.Selection.Font.Italic
        End Get
        Set(ByVal Value As Boolean)
            'Задать или отменить выполнение курсивного  шрифта
            objDocument.ActiveWindow.Selection.Font.Italic = Value
        End Set
    End Property

    Sub Enter()
        'Перевод курсора на следующую строку
        objDocument.ActiveWindow.Selection.TypeParagraph()
    End Sub

    ''' <summary>
    ''' nTab is a position in points; the left-aligned tab stop is added to the selected paragraphs.
    ''' </summary>
    Sub SetTab(ByVal nTab As Single)
        'Задание второй табуляции
        objDocument.ActiveWindow.Selection.ParagraphFormat.TabStops.Add(nTab, Microsoft.Office.Interop.Word.WdTabAlignment.wdAlignTabLeft, Microsoft.Office.Interop.Word.WdTabLeader.wdTabLeaderSpaces)
    End Sub

    Sub InsertTab()
        'Вставка символа табуляции

        On Error GoTo ErrorTab
        ' A failure shows the message, then Resume Next leaves the sub without a tab.
        objDocument.ActiveWindow.Selection.TypeText(vbTab)
        Exit Sub
ErrorTab:
        MsgBox("Невозможно вставить символ табуляции! Error in ClassWord::InsertTab ", MsgBoxStyle.OkOnly, "Ошибка!")
        Resume Next
    End Sub

    Property Orientation() As String
        Get
            'Возвращает ориентацию листа

            On Error GoTo ErrorOrientation
            Orientation = strOrientation
            Exit Property
ErrorOrientation:
            MsgBox("Невозможно прочитать свойство ориентации листа! Error in ClassWord::Orientation ", MsgBoxStyle.OkOnly, "Ошибка!")
            Resume
        End Get
        Set(ByVal Value As String)
            'Задать ориентацию листа
            On Error GoTo ErrorOrientation
            ' The value is stored before it is applied, so an unrecognised string is still
            ' returned by the getter even though the page is unchanged.
            strOrientation = Value
            ' Only "standart" (portrait) and "albom" (landscape) change the page.
            Select Case strOrientation
                Case "standart"
                    objDocument.ActiveWindow.Selection.PageSetup.Orientation = Microsoft.Office.Interop.Word.WdOrientation.wdOrientPortrait
                Case "albom"
                    objDocument.ActiveWindow.Selection.PageSetup.Orientation = Microsoft.Office.Interop.Word.WdOrientation.wdOrientLandscape
            End Select
            Exit Property
ErrorOrientation:
            MsgBox("Невозможно задать ориентацию листа! Error in ClassWord::Orientation ", MsgBoxStyle.OkOnly, "Ошибка!")
            Resume Next
        End Set
    End Property

    Sub SetFontStyle(ByVal strStyle As String)
        'Задать стиль шрифта

        On Error GoTo ErrorStyle
        objDocument.ActiveWindow.Selection.Font.Name = strStyle
        Exit Sub
ErrorStyle:
        MsgBox("Невозможно задать стиль! Error in ClassWord::SetFontStyle ", MsgBoxStyle.OkOnly, "Ошибка!")
        Resume Next
    End Sub
    Sub NewPage()
        'переход на новую страницу
        objDocument.ActiveWindow.Selection.InsertBreak(Microsoft.Office.Interop.Word.WdBreakType.wdPageBreak)
    End Sub
    ''' <summary>
    ''' SeekView needs a page-based view, so any split pane is closed and normal or outline view is
    ''' switched to print layout first.
    ''' </summary>
    Sub OpenTopTitule()
        'Переход в режим верхнего колонтитула

        'Закрываем окно SpecialPane, если оно открыто
        If objDocument.ActiveWindow.View.SplitSpecial <> Microsoft.Office.Interop.Word.WdSpecialPane.wdPaneNone Then
            ' When a special pane is open, the window is split and the second pane is the special
            ' one.
            objDocument.ActiveWindow.Panes(2).Close()
        End If
        'Если активирован режим обычного вида или структуры, то переключаем в режим разметки страницы
        If objDocument.ActiveWindow.ActivePane.View.Type = Microsoft.Office.Interop.Word.WdViewType.wdNormalView Or objDocument.ActiveWindow.ActivePane.View.Type = Microsoft.Office.Interop.Word.WdViewType.wdOutlineView Then
            objDocument.ActiveWindow.ActivePane.View.Type = Microsoft.Office.Interop.Word.WdViewType.wdPrintView
        End If
        'Переходим в верхний колонтитул
        objDocument.ActiveWindow.ActivePane.View.SeekView = Microsoft.Office.Interop.Word.WdSeekView.wdSeekCurrentPageHeader
    End Sub
    Sub CloseTitule()
        'Закрыть колонтитул

        On Error GoTo ErrorTitule
        ' Returns from a header or footer opened by OpenTopTitule or OpenBottomTitule to the
        ' document body.
        objDocument.ActiveWindow.ActivePane.View.SeekView = Microsoft.Office.Interop.Word.WdSeekView.wdSeekMainDocument
        Exit Sub
ErrorTitule:
        MsgBox("Невозможно закрыть колонтитул! Error in ClassWord::CloseTitule ", MsgBoxStyle.OkOnly, "Ошибка!")
        Resume Next
    End Sub
    ''' <summary>
    ''' Skips the view checks of OpenTopTitule, so it needs a page-based view, for example after
    ''' OpenTopTitule has switched it.
    ''' </summary>
    Sub OpenBottomTitule()
        'Переход в режим нижнего колонтитула

        'Переход в нижний  колонтитул
        objDocument.ActiveWindow.ActivePane.View.SeekView = Microsoft.Office.Interop.Word.WdSeekView.wdSeekCurrentPageFooter
    End Sub
    Sub ZoomProcent(ByVal procent As Integer)
        'Изменяет масштаб документа  в процентах

        On Error GoTo ErrorZoom
        ' Percentage sets the zoom of the active window; it does not change the printed size.
        With objDocument.ActiveWindow.View.Zoom
            .Percentage = procent
        End With
        Exit Sub
ErrorZoom:
        MsgBox("Невозможно выполнить масштабирование! Error in ClassWord::ZoomProcent ", MsgBoxStyle.OkOnly, "Ошибка!")
        Resume Next
    End Sub
    ''' <summary>
    ''' The table goes at the selection; wdWord9TableBehavior gives Word's default bordered table,
    ''' and wdAutoFitContent sizes columns to their text. ActiveDocument is objDocument only while
    ''' that document stays active.
    ''' </summary>
    Sub InsertTable(ByVal nRows As Long, ByVal nCols As Long)
        'Вставка таблицы в активный документ

        objDocument.ActiveWindow.Application.ActiveDocument.Tables.Add(objDocument.ActiveWindow.Selection.Range, nRows, nCols, Microsoft.Office.Interop.Word.WdDefaultTableBehavior.wdWord9TableBehavior, Microsoft.Office.Interop.Word.WdAutoFitBehavior.wdAutoFitContent)

    End Sub
    ''' <summary>
    ''' Row alignment places the whole table on the page; strings other than the three below leave
    ''' it as it was.
    ''' </summary>
    Sub SetTableAlign(ByVal align As String)
        'Делаем оступ таблицы справа,слева,или по центру

        Select Case align
            Case "Left"
                objDocument.ActiveWindow.Selection.Tables(1).Rows.Alignment = Microsoft.Office.Interop.Word.WdRowAlignment.wdAlignRowLeft
            Case "Center"
                objDocument.ActiveWindow.Selection.Tables(1).Rows.Alignment = Microsoft.Office.Interop.Word.WdRowAlignment.wdAlignRowCenter
            Case "Right"
                objDocument.ActiveWindow.Selection.Tables(1).Rows.Alignment = Microsoft.Office.Interop.Word.WdRowAlignment.wdAlignRowRight
        End Select
    End Sub
    Sub Move(ByVal strDirection As String)
        'Перемещ.курсора влево,вправо,вверх,вниз для ускорения ввода

        strDirection = strDirection.ToLower
        Select Case strDirection
            Case "right"
                ' Left and right move one character, up and down one line.
                objDocument.ActiveWindow.Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCharacter, 1)
            Case "left"
                objDocument.ActiveWindow.Selection.MoveLeft(Microsoft.Office.Interop.Word.WdUnits.wdCharacter, 1)
            Case "up"
                objDocument.ActiveWindow.Selection.MoveUp(Microsoft.Office.Interop.Word.WdUnits.wdLine, 1)
            Case "down"
                objDocument.ActiveWindow.Selection.MoveDown(Microsoft.Office.Interop.Word.WdUnits.wdLine, 1)
        End Select
    End Sub
    Sub InsertCopyRight()
        'Вставка символа копирайта

        On Error GoTo ErrorCopyRight
        objDocument.ActiveWindow.Selection.InsertSymbol(169, Type.Missing, True, 0)
        Exit Sub
ErrorCopyRight:
        MsgBox("Невозможно вставить символ CopyRight! Error in ClassWord::InsertCopyRight ", MsgBoxStyle.OkOnly, "Ошибка!")
        Resume Next
    End Sub
    Sub InsertNumPage()
        'Вставка номера страницы
        objDocument.ActiveWindow.Selection.Fields.Add(objDocument.ActiveWindow.Selection.Range, Microsoft.Office.Interop.Word.WdFieldType.wdFieldPage)
    End Sub
    Sub UnionCells(ByVal nCount As Integer)
        'Объединение клеток таблицы
        objDocument.ActiveWindow.Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCharacter, nCount, Microsoft.Office.Interop.Word.WdMovementType.wdExtend)
        objDocument.ActiveWindow.Selection.Cells.Merge()
    End Sub
    Sub MoveRightCell(Optional ByVal nCountCells As Integer = 1)
        'Перемещение на nCountCell вправо

        objDocument.ActiveWindow.Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell, nCountCells)
    End Sub

    Sub MoveLeftCell(Optional ByVal nCountCells As Integer = 1)
        'Перемещение на nCountCells влево

        objDocument.ActiveWindow.Selection.MoveLeft(Microsoft.Office.Interop.Word.WdUnits.wdCell, nCountCells)
    End Sub

    Sub SetCellsColor(ByVal color As Microsoft.Office.Interop.Word.WdColor)
        'Сделать цвет выделенных клеток
        With objDocument.ActiveWindow.Selection.Cells.Shading
            .BackgroundPatternColor = color
        End With
    End Sub

    ''' <summary>
    ''' Integer overload for raw colour numbers; Option Strict Off lets the Integer be assigned to
    ''' Word's colour property without a cast.
    ''' </summary>
    Sub SetCellsColor(ByVal color As Integer)
        'Сделать цвет выделенных клеток
        With objDocument.ActiveWindow.Selection.Cells.Shading
            .BackgroundPatternColor = color
        End With
    End Sub
    Function DesignSelectionCells(ByVal bord As Border, Optional ByVal style As StyleLine = StyleLine.Singl, Optional ByVal size As SizeLine = SizeLine.Small) As Boolean
        'Задать Отрисовку границ выделенной клетки

        Try
            'Возвращаем ссылку на Expression.Выражение,обозначающее объект Cells.Клетки 
            With objDocument.ActiveWindow.Selection.Cells
                ' bord picks a single side, so drawing a full box takes four calls, one for each
                ' Border value.
                With .Borders(bord)
                    .LineStyle = style
                    ' Width is set only when a line is drawn; with None the size argument is
                    ' ignored.
                    If style <> StyleLine.None Then
                        .LineWidth = size
                    End If
                    ' Colour is always reset to automatic, overwriting any colour set earlier.
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorAutomatic
                End With
            End With
            DesignSelectionCells = True
        Catch ex As Exception
            DesignSelectionCells = False
            ' The exception is rethrown after the result is set, so the caller receives the error
            ' itself.
            Throw ex
        End Try
    End Function
    Sub CloseWord()
        'Закрывает WORD

        On Error GoTo ErrorClose

        ' Only the references are dropped; Word and the document stay open for the user.
        objDocument = Nothing
        objWord = Nothing
        Exit Sub
ErrorClose:
        MsgBox("Невозможно корректно завершить экспорт в Word 2000! Error in ClassWord::CloseWord ", MsgBoxStyle.OkOnly, "Ошибка!")
        Resume Next
    End Sub
End Class
