''' <summary>
''' Keeps daily menus in a 1-based Collection, where a menu's number is its current position, so a
''' removal shifts later menus down one; clsRasklad.DelMenu renumbers its references to match.
''' AddMenu appends an empty menu, and SetMenu places a copy of a given menu at a position,
''' replacing what was there.
''' </summary>
Public Class clsMenuList
    Private colMenuList As New Collection

    Public Sub AddMenu(ByVal day As Integer, Optional ByVal Name As String = " ") ' добавление или замена меню дня рациона под n-номером
        Dim TmpMenu As New clsMenuOfDay

        Name = Trim(Name)
        If Name = "" Then
            ' Str adds a leading sign space, so the default name of a third menu has two spaces
            ' after "День".
            Name = "День " & Str(colMenuList.Count + 1)
        End If


        TmpMenu.nameMenuOfDay = Name
        If colMenuList.Count < 1 Then
            colMenuList.Add(Item:=TmpMenu)
        Else
            colMenuList.Add(Item:=TmpMenu, after:=colMenuList.Count)
        End If
    End Sub
    Public Sub DelMenu(ByVal day As Integer)

        If colMenuList.Count > 0 Then
            colMenuList.Remove(day)
        End If

    End Sub
    Public Function GetMenu(ByRef day As Integer) As clsMenuOfDay

        Try
            GetMenu = colMenuList.Item(day)

        Catch ex As Exception
            GetMenu = Nothing
        End Try


    End Function


    Public Sub SetMenu(ByVal dayMenu As clsMenuOfDay, ByVal day As Integer, Optional ByVal Name As String = " ")
        Dim TmpMenu As New clsMenuOfDay
        Dim tempDay As Integer

        Name = Trim(Name)
        If Name = "" Then
            Name = "День " & Str(colMenuList.Count + 1)
        End If

        TmpMenu.nameMenuOfDay = Name

        For tempDay = 1 To 3
            TmpMenu.SetTrapeza(Trapeza:=dayMenu.GetTrapeza(tempDay), indexTrapeza:=tempDay)
        Next tempDay


        ' With 3 menus and day 2, removal leaves 2, so the copy is inserted before position 2;
        ' with day 5 it is appended as position 4.
        If colMenuList.Count >= day Then
            DelMenu(day)
        End If

        If colMenuList.Count < day Then
            colMenuList.Add(Item:=TmpMenu)
        Else
            colMenuList.Add(Item:=TmpMenu, before:=day)
        End If
    End Sub
    Public ReadOnly Property size() As Integer
        Get
            size = colMenuList.Count
        End Get
    End Property
End Class
