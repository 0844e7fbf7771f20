''' <summary>
''' Holds consumption-tax settings (a rounding mode, a calculation unit and a rate in percent) and
''' uses them to compute the tax on a price and the pre-tax amount inside a tax-included total.
''' Property setters ignore out-of-range values, so the fields keep their previous values. Both
''' calculations read TaxRate and TaxCalcType at call time and round to whole units.
''' </summary>
Public Class HTax

    Public Const XML_FILENAME As String = "HTax.xml"

#Region " 定数 "

    ''' <summary>
    ''' 消費税計算区通系を表す列挙体
    ''' </summary>
    Public Enum TaxCalcTypes
        Round = 0
        RoundUp = 1
        RoundDown = 2
    End Enum

    ''' <summary>
    ''' 消費税計算単位を表す列挙体
    ''' </summary>
    Public Enum TaxCalcUnits
        All = 0
        RowEach = 1
    End Enum

#End Region

#Region " フィールド "

    Private _TaxCalcType As Integer = TaxCalcTypes.Round
    Private _TaxCalcUnit As Integer = TaxCalcUnits.All
    ''' <summary>
    ''' The rate is a percentage: 5 means 5 percent, since GetTax divides by 100.
    ''' </summary>
    Private _TaxRate As Double = 5

#End Region

#Region " プロパティ "

    ''' <summary>
    ''' 消費税計算通系を取得、設定します。
    ''' </summary>
    ''' <value>消費税計算区情の場合は TaxCalcTypes列挙体を返却します。</value>
    Public Property TaxCalcType() As TaxCalcTypes
        Get
            Return _TaxCalcType
        End Get
        Set(ByVal Value As TaxCalcTypes)
            ' Values outside Round..RoundDown, such as 7 cast to TaxCalcTypes, are silently
            ' dropped.
            If Value >= TaxCalcTypes.Round And Value <= TaxCalcTypes.RoundDown Then _TaxCalcType = Value
        End Set
    End Property

    ''' <summary>
    ''' 消費税計算単位を取得、設定します。
    ''' </summary>
    ''' <value>消費税計算単位の場合は TaxCalcUnit列挙体を返却します。</value>
    Public Property TaxCalcUnit() As TaxCalcUnits
        Get
            Return _TaxCalcUnit
        End Get
        Set(ByVal Value As TaxCalcUnits)
            If Value >= TaxCalcUnits.All And Value <= TaxCalcUnits.RowEach Then _TaxCalcUnit = Value
        End Set
    End Property

    ''' <summary>
    ''' 消費税率を取得、設定します。
    ''' </summary>
    ''' <value>消費税率を返却します。</value>
    Public Property TaxRate() As Double
        Get
            Return _TaxRate
        End Get
        Set(ByVal Value As Double)
            ' Negative rates are ignored; zero is accepted and makes every tax zero.
            If Value >= 0 Then _TaxRate = Value
        End Set
    End Property

#End Region

#Region " メソッド "

    ''' <summary>
    ''' 消費税額を計算します。
    ''' </summary>
    ''' <param name="Price">消費税額を計算する元の金額</param>
    ''' <returns>消費税額を返却します。</returns>
    Public Function GetTax(ByVal Price As Decimal) As Decimal
        ' Price 1050 at rate 5 gives 5250, which is 52.5 after dividing by 100 and rounds to 53,
        ' 53 or 52 for Round, RoundUp and RoundDown.
        Dim lvTax As Double = CDbl(Price) * TaxRate '消費税額
        Dim lvRetKingaku As Decimal             'Decimalに変換

        Select Case TaxCalcType
            Case TaxCalcTypes.Round
                ' Floor of x + 0.5 rounds halves upward, so -52.5 becomes -52.
                lvRetKingaku = Math.Floor(lvTax / 100 + 0.5)

            Case TaxCalcTypes.RoundUp
                lvRetKingaku = Math.Ceiling(lvTax / 100)

            Case TaxCalcTypes.RoundDown
                lvRetKingaku = Math.Floor(lvTax / 100)

        End Select

        Return lvRetKingaku

    End Function

    Public Function GetKingakuFromTotal(ByVal Total As Decimal, Optional ByRef Tax As Decimal = 0) As Decimal
        ' Total 1050 at rate 5 gives 1050 × 100 / 105 = 1000, so Tax is 50; Tax is the remainder
        ' after whichever rounding was applied.
        Dim lvKingaku As Double = CDbl(Total) * (100 / (100 + TaxRate)) '税抜額計算
        Dim lvRetKingaku As Decimal             'Decimalに変換

        Select Case TaxCalcType
            Case TaxCalcTypes.Round
                lvRetKingaku = Math.Floor(lvKingaku + 0.5)

            Case TaxCalcTypes.RoundUp
                lvRetKingaku = Math.Ceiling(lvKingaku)

            Case TaxCalcTypes.RoundDown
                lvRetKingaku = Math.Floor(lvKingaku)

        End Select

        Tax = Decimal.Subtract(Total, lvRetKingaku)

        Return lvRetKingaku

    End Function


#End Region

End Class
