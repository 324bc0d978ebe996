''' <summary>
''' Holds a budget balance summary in four read/write properties, each backed by its own private
''' field, with no validation or computation. The three budget amounts are Decimal, while
''' Consumed_Budget is a String that callers must convert before doing arithmetic. Nothing here ties
''' Balance_to_Release_Budget to the other amounts, so whoever fills the object has to keep them
''' consistent.
''' </summary>
Public Class WBSBalanceDetails


#Region "Properties"

    Private _Approved_Budget As Decimal
    Public Property Approved_Budget() As Decimal
        Get
            Return Me._Approved_Budget
        End Get
        Set(ByVal value As Decimal)
            Me._Approved_Budget = value
        End Set
    End Property


    Private _Release_Approved_Budget As Decimal
    Public Property Release_Approved_Budget() As Decimal
        Get
            Return Me._Release_Approved_Budget
        End Get
        Set(ByVal value As Decimal)
            Me._Release_Approved_Budget = value
        End Set
    End Property


    Private _Balance_to_Release_Budget As Decimal
    Public Property Balance_to_Release_Budget() As Decimal
        Get
            Return Me._Balance_to_Release_Budget
        End Get
        Set(ByVal value As Decimal)
            Me._Balance_to_Release_Budget = value
        End Set
    End Property

    Private _Consumed_Budget As String
    Public Property Consumed_Budget() As String
        Get
            Return Me._Consumed_Budget
        End Get
        Set(ByVal value As String)
            Me._Consumed_Budget = value
        End Set
    End Property

#End Region

End Class
