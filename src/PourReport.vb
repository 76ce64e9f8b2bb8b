''' <summary>
''' Builds one report from objPourCount records: brands and cocktails go into separate lists, and
''' each import copies pour counts for sizes 1 to 3 along with cost and retail. Brand imports also
''' convert millilitre figures to ounces with mlPerOunce. No total is stored. Each total, profit and
''' pour-cost method walks the lists again when called, so the results follow any rows added later.
''' The combined figures are built from the per-list sums.
''' </summary>
Public Class objPourReport
    ''' <summary>
    ''' Millilitres per US fluid ounce. objPourReport_Brands keeps its own copy, and UnitsUsed
    ''' undoes this import's conversion only while the two values stay equal.
    ''' </summary>
    Const mlPerOunce As Decimal = 29.5735296875D
    Public Property CustomerName As String
    Public Property StartTime As Date
    Public Property EndTime As Date
    Public Property Brands As List(Of objPourReport_Brands) = New List(Of objPourReport_Brands)
    Public Property Cocktails As List(Of objPourReport_Cocktails) = New List(Of objPourReport_Cocktails)


    Public Sub ImportBrandFromPourCount(item As objPourCount)
        Dim objBrand As New objPourReport_Brands

        objBrand.Name = item.Name
        objBrand.BottleSize = item.BottleSize
        ' The indexers subtract one, so pour sizes 1 to 3 fill array slots 0 to 2. Slots for sizes
        ' 4 and 5 stay zero.
        For i As Integer = 1 To 3
            objBrand.PS_Pours(i) = item.PS_Pours(i)
        Next
        objBrand.TotalCost = item.TotalCost
        objBrand.TotalRetail = item.TotalRetail
        ' Worked example: 750 mL used gives 750 / 29.5735 ≈ 25.36 oz.
        objBrand.TotalUsed_Oz = item.TotalUsed_ML / mlPerOunce
        ' Per-mL cost times mL per ounce gives the per-ounce cost. Worked example: 0.02 per mL
        ' gives ≈ 0.59 per oz.
        objBrand.CostPerOz = item.CostPerML * mlPerOunce

        Brands.Add(objBrand)
    End Sub

    Public Sub ImportCocktailFromPourCount(item As objPourCount)

        Dim objCocktail As New objPourReport_Cocktails

        objCocktail.Name = item.Name
        For i As Integer = 1 To 3
            objCocktail.PS_Pours(i) = item.PS_Pours(i)
        Next

        objCocktail.TotalCost = item.TotalCost
        objCocktail.TotalRetail = item.TotalRetail

        Cocktails.Add(objCocktail)

    End Sub

    Public Sub SortAllItemsbyName()
        ' Sorts with String.CompareTo, which is culture-sensitive. A row whose Name is Nothing in
        ' the p1 position throws NullReferenceException.
        Brands.Sort(Function(p1, p2) p1.Name.CompareTo(p2.Name))
        Cocktails.Sort(Function(p1, p2) p1.Name.CompareTo(p2.Name))
    End Sub

    ''' <summary>
    ''' PS is a 1-based pour size, and values 1 to 5 are in range. Sizes 4 and 5 always sum to zero
    ''' after imports, and 0 throws IndexOutOfRangeException.
    ''' </summary>
    Public Function TotalPours_Brand(PS As Integer) As Integer
        Dim iTotalPours As Integer = 0
        For Each b In Brands
            iTotalPours += b.PS_Pours(PS)
        Next

        Return iTotalPours
    End Function


    Public Function TotalPours_Cocktails(PS As Integer) As Integer
        Dim iTotalPours As Integer = 0
        For Each c In Cocktails
            iTotalPours += c.PS_Pours(PS)
        Next

        Return iTotalPours
    End Function

    ''' <summary>
    ''' Only brands are summed, because cocktail rows carry no volume.
    ''' </summary>
    Public Function TotalOzsUsed() As Decimal
        Dim decTotalOzs As Decimal = 0
        For Each brand As objPourReport_Brands In Brands
            decTotalOzs += brand.TotalUsed_Oz
        Next

        Return decTotalOzs
    End Function

    ''' <summary>
    ''' Sums each brand's bottles used. A brand with BottleSize zero throws DivideByZeroException.
    ''' </summary>
    Public Function TotalUnitsUsed() As Decimal
        Dim decTotalUnits As Decimal = 0
        For Each brand As objPourReport_Brands In Brands
            decTotalUnits += brand.UnitsUsed
        Next

        Return decTotalUnits
    End Function

    Public Function TotalCost_Brands() As Decimal
        Dim decCost As Decimal = 0
        For Each m In Brands
            decCost += m.TotalCost
        Next

        Return decCost
    End Function

    Public Function TotalCost_Cocktails() As Decimal
        Dim decCost As Decimal = 0
        For Each m In Cocktails
            decCost += m.TotalCost
        Next

        Return decCost
    End Function

    ''' <summary>
    ''' Each part walks its own list again, so this costs two full passes.
    ''' </summary>
    Public Function TotalCost() As Decimal
        Return TotalCost_Brands() + TotalCost_Cocktails()

    End Function

    Public Function TotalRetail_Brands() As Decimal
        Dim decRetail As Decimal = 0
        For Each m In Brands
            decRetail += m.TotalRetail
        Next

        Return decRetail
    End Function

    Public Function TotalRetail_Cocktails() As Decimal
        Dim decRetail As Decimal = 0
        For Each m In Cocktails
            decRetail += m.TotalRetail
        Next

        Return decRetail
    End Function

    Public Function TotalRetail() As Decimal
        Return TotalRetail_Brands() + TotalRetail_Cocktails()
    End Function

    Public Function TotalProfit_Brands() As Decimal
        Return TotalRetail_Brands() - TotalCost_Brands()
    End Function

    Public Function TotalProfit_Cocktails() As Decimal
        Return TotalRetail_Cocktails() - TotalCost_Cocktails()
    End Function

    Public Function TotalProfit() As Decimal
        Return TotalRetail() - TotalCost()
    End Function

    ''' <summary>
    ''' Worked example: cost 250 and retail 1000 give 0.25. Zero retail, as with empty lists, throws
    ''' DivideByZeroException.
    ''' </summary>
    Public Function PourCostFraction() As Decimal
        Return TotalCost() / TotalRetail()
    End Function

    ''' <summary>
    ''' Same ratio scaled by 100, so cost 250 and retail 1000 give 25.
    ''' </summary>
    Public Function PourCostPercentage() As Decimal
        Return (TotalCost() / TotalRetail()) * 100
    End Function

End Class

Public Class objPourReport_Brands
    Const mlPerOunce As Decimal = 29.5735296875D
    Public Property Name As String
    Private objPS_Pours(4) As Integer
    Public Property BottleSize As Decimal
    Public Property TotalUsed_Oz As Decimal
    Public Property CostPerOz As Decimal
    Public Property TotalRetail As Decimal
    Public Property TotalCost As Decimal

    ''' <summary>
    ''' The default indexer maps a 1-based pour size onto five slots, so PS 1 to 5 is in range.
    ''' </summary>
    Default Public Property PS_Pours(ByVal PS As Integer)
        Get
            Return objPS_Pours(PS - 1)
        End Get
        Set(ByVal value)
            objPS_Pours(PS - 1) = value
        End Set
    End Property

    Public Function Profit() As Decimal
        Return TotalRetail - TotalCost
    End Function

    Public Function UnitsUsed() As Decimal
        ' Turns ounces back into millilitres before dividing. When BottleSize is in millilitres,
        ' this gives bottles used. Worked example: 25.36 oz becomes ≈ 750 mL, so a 750 bottle
        ' gives 1.0.
        Return (TotalUsed_Oz * mlPerOunce) / BottleSize
    End Function

End Class

Public Class objPourReport_Cocktails

    Public Property Name As String
    Private objPS_Pours(4) As Integer
    Public Property TotalRetail As Decimal
    Public Property TotalCost As Decimal

    Default Public Property PS_Pours(ByVal PS As Integer)
        Get
            Return objPS_Pours(PS - 1)
        End Get
        Set(ByVal value)
            objPS_Pours(PS - 1) = value
        End Set
    End Property

    ''' <summary>
    ''' Does the same copy as objPourReport.ImportCocktailFromPourCount, but fills this instance in
    ''' place instead of adding a new row to a list.
    ''' </summary>
    Public Sub ImportFromPourCount(item As objPourCount)
        Name = item.Name

        For i As Integer = 1 To 3
            PS_Pours(i) = item.PS_Pours(i)
        Next


        TotalCost = item.TotalCost
        TotalRetail = item.TotalRetail


    End Sub

    Public Function Profit() As Decimal
        Return TotalRetail - TotalCost
    End Function

End Class
