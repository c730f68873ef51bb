''' <summary>
''' Holds one product's name, unit, norm, weight and ratio behind properties whose setters silently
''' keep the previous value when given an invalid one. clsTrapeza.GetVes multiplies ves by HRatio of
''' ratioProduct to get the product's weight in a meal.
''' </summary>
Public Class clsProduct


    Private strProductName As String
    Private strUnit As String
    Private intProductNorma As Integer
    Private VesProduct As Double
    Private kProduct As Integer

        'Имя и единицы измерения продукта
    Property Name() As String
        Set(Value As String)

            ' Nothing also compares equal to "" here, so it is rejected too.
            If Value <> "" Then
                strProductName = Value
            End If

        End Set
        Get
            Name = strProductName
        End Get

    End Property
    Property Unit() As String
        Set(Value As String)
            If Value <> "" Then
                strUnit = Value
            End If

        End Set
        Get
            Unit = strUnit
        End Get

    End Property


    Property Norma() As Integer
        Set(Value As Integer)
            If Value >= 0 Then
                intProductNorma = Value
            End If
        End Set
        Get
            Norma = intProductNorma
        End Get

    End Property
    Property ves() As Double
        Set(Value As Double)
            If Value >= 0 Then
                VesProduct = Value
            End If

        End Set
        Get
            If VesProduct >= 0 Then
                ves = VesProduct
            Else
                ves = 0
            End If

        End Get

    End Property

    Property ratioProduct() As Integer
        Set(Value As Integer)
            ' Only positive ratios are stored; since the field starts at 0, ratioProduct reads 0
            ' until set or until ResetRatio sets it to 1.
            If Value > 0 Then
                kProduct = Value
            End If

        End Set
        Get
            ratioProduct = kProduct
        End Get
    End Property

#Region "Продукция норм на одного человека на меню (на день)"
    Sub ResetRatio()
    kProduct = 1
End Sub

#End Region

End Class
