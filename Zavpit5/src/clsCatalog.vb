' Keeps an ordered list of clsProduct objects in a 1-based Collection. AddProduct builds and
' appends a product from raw strings and numbers, the default indexer and GetIndexProduct read it
' back by position or name, and DelAllProduct empties it.
Option Strict Off
Option Explicit On

Public Class clsCatalog
	
	Private colList As New Collection
	Public ReadOnly Property size() As Integer
		Get
			size = colList.Count
		End Get
	End Property
	
	Public Sub AddProduct(ByVal Name As String, ByVal norm As String, ByVal ed As String, Optional ByVal udVes As Double = 0, Optional ByVal k As Integer = 1)
		Dim objProduct As New clsProduct
		
		objProduct.Name = Name
		' Val reads only the leading number, so "2.5 kg" gives 2.5 and a non-numeric string gives
		' 0.
		objProduct.Norma = Val(norm)
		objProduct.Unit = ed
		objProduct.ves = udVes
		objProduct.ratioProduct = k
		colList.Add(objProduct)
	End Sub
	
	Default Public ReadOnly Property GetProduct(ByVal i As Integer) As clsProduct
		Get
			GetProduct = colList.Item(i)
		End Get
	End Property
	
	Public Sub DelAllProduct()
		Dim j As Integer
		Dim n As Integer
		
		n = size
		If n > 0 Then
			For j = 1 To n
				' Always removes position 1, because each removal shifts the remaining items down.
				colList.Remove(1)
			Next j
		End If
	End Sub
	
	Public Function GetIndexProduct(ByVal Name As String) As Integer
		Dim objProduct As clsProduct
		Dim lCount As Integer
		Dim j As Integer
		
		lCount = colList.Count
		If lCount > 0 Then
			For j = 1 To lCount
				objProduct = Me.GetProduct(j)
				If objProduct.Name = Name Then
					GetIndexProduct = j
					Exit Function
				End If
			Next j
		End If
		' 0 means no exact name match, since Collection positions start at 1.
		GetIndexProduct = 0
	End Function
End Class
