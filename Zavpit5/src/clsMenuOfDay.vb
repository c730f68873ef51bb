''' <summary>
''' A day's menu: a name and exactly three meal slots, addressed as 1 to 3 and stored at array
''' positions 0 to 2. SetTrapeza stores a fresh meal rebuilt from the source's product indices
''' rather than the source object itself, and GetVes sums the three meals' weights.
''' </summary>
Public Class clsMenuOfDay
    Private arrMenuOfDay() As clsTrapeza = {New clsTrapeza, New clsTrapeza, New clsTrapeza}
    Public nameMenuOfDay As String

    Public Sub SetTrapeza(ByVal Trapeza As clsTrapeza, ByVal indexTrapeza As Integer) 'установка трапезы меню на index-трапезу
        Dim TmpTrapeza As New clsTrapeza
        Dim tempIndexProduct As Integer

        If Trapeza.GetCountProduct > 0 Then
            For tempIndexProduct = 1 To Trapeza.GetCountProduct
                TmpTrapeza.AddProduct(indexProduct:=Trapeza.GetIndexProduct(tempIndexProduct), indexAfter:=-1)
            Next
        End If

        ' Indices outside 1 to 3 are ignored and the built copy is dropped.
        If indexTrapeza > 0 And indexTrapeza < 4 Then
            arrMenuOfDay(indexTrapeza - 1) = TmpTrapeza
        End If
    End Sub
    Public Function GetTrapeza(ByVal indexTrapeza As Integer) As clsTrapeza 'Функция получения трапез
        If indexTrapeza > 0 And indexTrapeza < 4 Then
            GetTrapeza = arrMenuOfDay(indexTrapeza - 1)
        End If
    End Function
    Public Function GetVes() As Integer
        Dim tSumm As Integer = 0
        ' A slot never set is an empty meal.
        tSumm = tSumm + arrMenuOfDay(0).GetVes()
        tSumm = tSumm + arrMenuOfDay(1).GetVes()
        tSumm = tSumm + arrMenuOfDay(2).GetVes()
        GetVes = tSumm
    End Function
End Class
