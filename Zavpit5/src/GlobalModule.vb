Option Strict On

Public Module GlobalModule
    'всё что связано с глобальными событиями выполняется здесь

    'Создаём рассадку
    Public Raskladka As New clsRasklad
    Public Catalog As New clsCatalog            'Список продуктов
    Public MenuDayList As New clsMenuList       'Список меню

    Public Const strWebSite As String = "http://www.makerhome.example"
    Public Const strEmail As String = "mailto:author@makerhome.example"
    Public Const strMadeProduct As String = "Product of Sample Studio"

    'Версия программы
    Public Version As String

    'состав отряда
    Public intCountPeople As Integer
    Public intPeriod As Integer
    Public intCountSmen As Integer

    'расчет дат рассадки
    Public dateBegin As Date
    Public dateEnd As Date
    Public intCountDay As Integer

    'расчет серии рассадки
    Public beginRaskladTrapeza As Integer
    Public endRaskladTrapeza As Integer

    'строка различий в рассадках
    Public strDiffRasklad As String

    'ESC
    Public Enum YN
        ''' <summary>
        ''' -1 matches the Integer value of a VB True, so a YN converts to and from Boolean.
        ''' </summary>
        Yes = -1
        No = 0
    End Enum

    'выполняется первоначальная настройка рассадки
    'экран настройки или пересчёт

    Public REdit As YN

    'начальная и конечная дата
    Public dateBeginFlag As Boolean
    Public dateEndFlag As Boolean

    Public strFileRasklad As String


    ''' <summary>
    ''' Rounds the head count up to whole groups of k: 25 people with k = 4 gives 6 remainder 1, so
    ''' 7. Returns 0 when either the head count or k is zero or negative.
    ''' </summary>
    Public Function HRatio(ByVal k As Integer) As Integer
        'расчёт харчеваемого состава
        'k-количество питающихся
        Dim i As Integer

        If intCountPeople > 0 And k > 0 Then
            'формула i=z div k; остаток(i+1)
            i = intCountPeople \ k
            If intCountPeople Mod k > 0 Then
                i += 1
            End If
        Else
            i = 0
        End If
        Return i
    End Function

End Module
