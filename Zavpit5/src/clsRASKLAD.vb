''' <summary>
''' Maps each schedule day to a menu number, a position in MenuDayList, held in an Integer array
''' where 0 means no menu. The array starts empty, so InitRasklad must size it to intCountDay before
''' days are filled, cleared or read. addDay stores at slot day - 1, while GetMenu, DelDay and
''' ViewRasklad use day itself as the slot.
''' </summary>
Public Class clsRasklad

    

    Private colRasklad(-1) As Integer

    Public Enum PrintOption
        printDate = 1
        printSmena = 0
    End Enum


    Public Function GetMenu(ByVal day As Integer) As Integer
        GetMenu = colRasklad(day)
    End Function
    Public Sub addDay(ByVal numberMenuOfDay As Integer, ByVal day As Integer)
        colRasklad(day - 1) = numberMenuOfDay
    End Sub


    Public Sub ClearRasklad()
        Dim tDay As Integer
        For tDay = 1 To intCountDay
            colRasklad(tDay - 1) = 0
        Next tDay
    End Sub
    Public Sub ViewRasklad(ByVal day As Integer, ByVal numberTrapeza As Integer)
        Dim nMenuOfDay As Integer
        Dim tMenuOfDay As clsMenuOfDay
        Dim tTrapeza As clsTrapeza

        nMenuOfDay = colRasklad(day)
        If nMenuOfDay > 0 Then
            tMenuOfDay = MenuDayList.GetMenu(nMenuOfDay)
            tTrapeza = tMenuOfDay.GetTrapeza(numberTrapeza)
            tTrapeza.ViewRasklad()
        End If
    End Sub
    Public Function GetVes() As Long
        Dim tSum As Long = 0
        Dim tempDay, nMenuOfDay As Integer


        For tempDay = 1 To intCountDay
            nMenuOfDay = colRasklad(tempDay - 1)
        Next

        GetVes = tSum

    End Function
    Public Function GetCountMenuDay()
        GetCountMenuDay = intCountDay
    End Function
    Public Sub InitRasklad()
        ' Preserve keeps existing entries; new slots start at 0 and shrinking drops the trailing
        ' days.
        ReDim Preserve colRasklad(intCountDay - 1)
    End Sub
    Public Sub DelDay(ByVal day As Integer)
        colRasklad(day) = 0
    End Sub
    Public Sub DelMenu(ByVal nMenu As Integer)
        Dim n, tempCount As Integer

        tempCount = GetCountMenuDay()

        If tempCount > 0 Then
            For n = 1 To tempCount
                If colRasklad(n - 1) = nMenu Then
                    colRasklad(n - 1) = 0
                End If
            Next

            ' The second pass keeps numbers aligned with MenuDayList after a removal: days [2, 3,
            ' 1] with menu 2 deleted become [0, 3, 1], then [0, 2, 1].
            For n = 1 To tempCount
                If colRasklad(n - 1) > nMenu Then
                    colRasklad(n - 1) = colRasklad(n - 1) - 1
                End If
            Next
        End If
    End Sub

End Class
