''' <summary>
''' A meal as an ordered, 1-based Collection of product indices into Catalog, holding each index at
''' most once. Callers address entries either by position (DelProduct, GetIndexProduct) or by
''' product index (GetIndexTrapezaProduct maps one to the other), and clsMenuOfDay copies a meal by
''' reading positions in order and re-adding them with AddProduct. GetVes turns the indices into a
''' rounded weight total.
''' </summary>
Public Class clsTrapeza
    Private colTrapezaList As New Collection

    Public Sub AddProduct(ByVal indexProduct As Integer, Optional ByVal indexAfter As Integer = -1) 'Добавление продукта в трапезу после индекса indexAfter
        Dim tmpIndex As Object
        Dim IsFindProduct As Boolean = False
        Dim tempIndex As Integer = 0


        For Each tmpIndex In colTrapezaList
            tempIndex = tempIndex + 1
            ' A product already in the meal leaves the list unchanged, whatever indexAfter says.
            If tmpIndex = indexProduct Then
                IsFindProduct = True
                Exit For
            End If
        Next


        If Not IsFindProduct Then

            ' On an empty list -1 stays negative, which also appends.
            If indexAfter = -1 AndAlso colTrapezaList.Count > 0 Then
                indexAfter = colTrapezaList.Count
            End If

            ' A position at or past the end or negative appends, 0 puts the product first, and otherwise
            ' it goes after that position. With 3 products and indexAfter 1, the new one becomes
            ' position 2.
            If indexAfter >= colTrapezaList.Count Or indexAfter < 0 Then
                colTrapezaList.Add(Item:=indexProduct)
            ElseIf indexAfter > 0 Then
                colTrapezaList.Add(Item:=indexProduct, after:=indexAfter)
            Else
                colTrapezaList.Add(Item:=indexProduct, Before:=1)
            End If
        End If

    End Sub
    Public Sub DelProduct(ByVal Index As Integer) 'Удаление продукта в трапезе (Index - номер продукта в коллекции)
        ' Index is a position, not a product index; a position outside 1 to the count raises.
        colTrapezaList.Remove(Index)
    End Sub
    Public Function GetCountProduct() As Integer

        GetCountProduct = colTrapezaList.Count

    End Function
    Public Sub ViewMenu()

    End Sub
    Public Sub ViewRasklad()

        Dim n As Integer = 1


    End Sub
    Public Function GetVes() As Integer

        Dim tSum As Integer = 0

        Dim tCountProduct As Integer
        Dim tempNumberProduct, tempIndexProduct As Integer


        tCountProduct = colTrapezaList.Count

        If tCountProduct > 0 Then
            For tempNumberProduct = 1 To tCountProduct
                tempIndexProduct = colTrapezaList(tempNumberProduct)

                ' CInt rounds each product's share to the nearest integer, halves to even, before
                ' summing: shares 2.5 and 3.5 add 2 and 4.
                tSum = tSum + CInt(Catalog(tempIndexProduct).ves * HRatio(Catalog(tempIndexProduct).ratioProduct))

            Next


        End If

        GetVes = tSum
    End Function
    Public Function GetIndexProduct(ByVal Index As Integer) As Integer

        GetIndexProduct = colTrapezaList(Index)

    End Function
    Public Sub DelAllProduct()
        Dim tempIndexProduct, tempNumberProduct As Integer
        tempNumberProduct = colTrapezaList.Count

        If tempNumberProduct > 0 Then
            For tempIndexProduct = 1 To tempNumberProduct
                ' Always removes the first entry, because each removal shifts the rest down one
                ' position.
                colTrapezaList.Remove(1)
            Next tempIndexProduct
        End If

    End Sub

    Public Function GetIndexTrapezaProduct(ByVal id As Integer)
        Dim tempNumberProduct, i As Integer

        tempNumberProduct = GetCountProduct()
        If tempNumberProduct > 0 Then
            For i = 1 To tempNumberProduct
                If colTrapezaList(i) = id Then
                    GetIndexTrapezaProduct = i
                    Exit Function
                End If
            Next
        End If
        ' Positions start at 1, so 0 reliably means the product is not in the meal.
        GetIndexTrapezaProduct = 0
    End Function
End Class
