''' <summary>
''' Carries three Decimal amounts for a budget close-out: the last released budget, the amount
''' consumed from it, and the remaining balance. Each property simply reads and writes its own
''' field. The class computes nothing, so Balance_Budget holds whatever the caller sets and all
''' three start at 0.
''' </summary>
Public Class WBSCloseBalanceDetails

    Private _Last_ReleaseBudget As Decimal
    Public Property Last_ReleaseBudget() As Decimal
        Get
            Return _Last_ReleaseBudget
        End Get
        Set(ByVal value As Decimal)
            _Last_ReleaseBudget = value
        End Set
    End Property

    Private _Consume_LastReleaseBudget As Decimal
    Public Property Consume_LastReleaseBudget() As Decimal
        Get
            Return _Consume_LastReleaseBudget
        End Get
        Set(ByVal value As Decimal)
            _Consume_LastReleaseBudget = value
        End Set
    End Property

    Private _Balance_Budget As Decimal
    Public Property Balance_Budget() As Decimal
        Get
            Return _Balance_Budget
        End Get
        Set(ByVal value As Decimal)
            _Balance_Budget = value
        End Set
    End Property


End Class
