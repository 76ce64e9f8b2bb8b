''' <summary>
''' Holds one counted item, a brand or a cocktail as flagged by Cocktail, with per-pour-size counts
''' and volumes, ingredient data and money totals. objPourReport reads Name, BottleSize, PS_Pours 1
''' to 3, TotalUsed_ML, CostPerML and both totals from it. The pour-size-indexed properties shift a
''' 1-based size to a 0-based array slot.
''' </summary>
Public Class objPourCount
    Public Property Name As String
    Private objPS_Pours(4) As Integer
    Private objml_PS(3) As Decimal
    Public Property BottleSize As Decimal
    Public Property Cocktail As Boolean
    Private oIngredient(4) As Integer 'ingredient (1-4)
    Private oIngAmount(4, 3) As Decimal 'ingredient (1-4), PS (1-4)
    Public Property TotalUsed_ML As Decimal
    Private oRetail(3) As Decimal
    Public Property CostPerML As Decimal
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
    ''' Four slots back this property, so PS 1 to 4 is in range, and 0 throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Property ml_PS(ByVal PS As Integer)
        Get
            Return objml_PS(PS - 1)
        End Get
        Set(ByVal value)
            objml_PS(PS - 1) = value
        End Set
    End Property

    Public Property Ingredient(ByVal ing As Integer)
        'ingredient (1-4)
        Get

            Return oIngredient(ing)
        End Get
        Set(ByVal value)
            'ingredient (1-4)
            oIngredient(ing) = value
        End Set
    End Property

    ''' <summary>
    ''' The ingredient index reaches the first dimension unshifted, while PS is shifted.
    ''' oIngAmount(ing, 0) therefore holds pour size 1.
    ''' </summary>
    Public Property IngAmount(ByVal ing As Integer, ByVal PS As Integer)
        'ingredient (1-4), PS (1-3)
        Get

            Return oIngAmount(ing, PS - 1)
        End Get
        Set(ByVal value)
            'ingredient (1-4), PS (1-3)
            oIngAmount(ing, PS - 1) = value
        End Set
    End Property

    Public Property Retail(ByVal PS As Integer)
        Get
            Return oRetail(PS - 1)
        End Get
        Set(ByVal value)
            oRetail(PS - 1) = value
        End Set
    End Property


End Class
