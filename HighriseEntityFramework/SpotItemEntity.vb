''' <summary>
''' Describes one spot item: its id, name and description, three category ids, status, quality-check
''' type and parent numbers, and fields for multi-spot indexing and list membership. Every member is
''' an independent property over a private field. The class computes nothing and keeps no relation
''' between the category ids, or between SpotIndex and SpotIndex_Count. Unset members hold 0 or
''' Nothing.
''' </summary>
Public Class SpotItemEntity
    Private _Spot_Id As Integer
    Public Property Spot_Id() As Integer
        Get
            Return _Spot_Id
        End Get
        Set(ByVal value As Integer)
            _Spot_Id = value
        End Set
    End Property

    Private _Spot_Name As String
    Public Property Spot_Name() As String
        Get
            Return _Spot_Name
        End Get
        Set(ByVal value As String)
            _Spot_Name = value
        End Set
    End Property

    Private _Spot_Description As String
    Public Property Spot_Description() As String
        Get
            Return _Spot_Description
        End Get
        Set(ByVal value As String)
            _Spot_Description = value
        End Set
    End Property

    ''' <summary>
    ''' SpotCat1_Id, SpotCat2_Id and SpotCat3_Id are three fixed slots; an unused slot stays 0, and
    ''' none is checked against SpotCategoryEntity.SpotCat_Id.
    ''' </summary>
    Private _SpotCat1_Id As Integer
    Public Property SpotCat1_Id() As Integer
        Get
            Return _SpotCat1_Id
        End Get
        Set(ByVal value As Integer)
            _SpotCat1_Id = value
        End Set
    End Property

    Private _SpotCat2_Id As Integer
    Public Property SpotCat2_Id() As Integer
        Get
            Return _SpotCat2_Id
        End Get
        Set(ByVal value As Integer)
            _SpotCat2_Id = value
        End Set
    End Property

    Private _SpotCat3_Id As Integer
    Public Property SpotCat3_Id() As Integer
        Get
            Return _SpotCat3_Id
        End Get
        Set(ByVal value As Integer)
            _SpotCat3_Id = value
        End Set
    End Property

    Private _Status As Integer
    Public Property Status() As Integer
        Get
            Return _Status
        End Get
        Set(ByVal value As Integer)
            _Status = value
        End Set
    End Property

    Private _QC_Type_Id As Integer
    Public Property QC_Type_Id() As Integer
        Get
            Return _QC_Type_Id
        End Get
        Set(ByVal value As Integer)
            _QC_Type_Id = value
        End Set
    End Property

    Private _QC_Parent_No As Integer
    Public Property QC_Parent_No() As Integer
        Get
            Return _QC_Parent_No
        End Get
        Set(ByVal value As Integer)
            _QC_Parent_No = value
        End Set
    End Property

    ''' <summary>
    ''' CheckMulti_Spot is an Integer, not a Boolean, so any value is accepted, not just 0 and 1.
    ''' </summary>
    Private _CheckMulti_Spot As Integer
    Public Property CheckMulti_Spot() As Integer
        Get
            Return _CheckMulti_Spot
        End Get
        Set(ByVal value As Integer)
            _CheckMulti_Spot = value
        End Set
    End Property

    ''' <summary>
    ''' SpotIndex and SpotIndex_Count are set separately, and nothing keeps SpotIndex below
    ''' SpotIndex_Count or above zero.
    ''' </summary>
    Private _SpotIndex As Integer
    Public Property SpotIndex() As Integer
        Get
            Return _SpotIndex
        End Get
        Set(ByVal value As Integer)
            _SpotIndex = value
        End Set
    End Property

    Private _SpotIndex_Count As Integer
    Public Property SpotIndex_Count() As Integer
        Get
            Return _SpotIndex_Count
        End Get
        Set(ByVal value As Integer)
            _SpotIndex_Count = value
        End Set
    End Property

    ''' <summary>
    ''' SpotList_Id links to a list by number only; no list object is held.
    ''' </summary>
    Private _SpotList_Id As Integer
    Public Property SpotList_Id() As Integer
        Get
            Return _SpotList_Id
        End Get
        Set(ByVal value As Integer)
            _SpotList_Id = value
        End Set
    End Property

End Class
