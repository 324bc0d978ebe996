''' <summary>
''' Carries one project task as mutable properties over private fields. These cover the schedule
''' (start, finish, completion and actual-start dates plus several day counters), volume of work and
''' its labour counterpart, estimated and actual cost, position fields, and unit details. Each
''' accessor is a direct read and write, and no member computes a value from another. Related fields
''' such as DaysWorked and effdaysworked, or VolOfWork and volcomplete, stay consistent only if
''' callers keep them so. The nested TaskTypes enum names two integer codes for Task_Type, which
''' itself stays a plain Integer, and no state is shared between instances.
''' </summary>
Public Class ProjectTask
    ''' <summary>
    ''' Costs are Double, so sums follow binary floating-point rounding; a value such as 0.1 is not
    ''' held exactly, unlike the Decimal amounts in other entities.
    ''' </summary>
    Private _actual_cost As Double
    Public Property actual_cost() As Double
        Get
            Return _actual_cost
        End Get
        Set(ByVal value As Double)
            _actual_cost = value
        End Set
    End Property

    ''' <summary>
    ''' ActualDaysWorked, DaysWorked and effdaysworked are three independent Double fields, and none
    ''' is derived from the others here.
    ''' </summary>
    Private _ActualDaysWorked As Double
    Public Property ActualDaysWorked() As Double
        Get
            Return _ActualDaysWorked
        End Get
        Set(ByVal value As Double)
            _ActualDaysWorked = value
        End Set
    End Property

    ''' <summary>
    ''' actualearliest, DayStarted, EarliestStartday and StartDay hold day counts as Long, while the
    ''' calendar values are separate Date properties that default to Date.MinValue; the class never
    ''' converts a day number to a Date or back.
    ''' </summary>
    Private _actualearliest As Long
    Public Property actualearliest() As Long
        Get
            Return _actualearliest
        End Get
        Set(ByVal value As Long)
            _actualearliest = value
        End Set
    End Property

    Private _actualstart_date As Date
    Public Property actualstart_date() As Date
        Get
            Return _actualstart_date
        End Get
        Set(ByVal value As Date)
            _actualstart_date = value
        End Set
    End Property

    Private _Built_Up As Double
    Public Property Built_Up() As Double
        Get
            Return _Built_Up
        End Get
        Set(ByVal value As Double)
            _Built_Up = value
        End Set
    End Property

    ''' <summary>
    ''' category_code is a raw Long with no lookup or range check.
    ''' </summary>
    Private _category_code As Long
    Public Property category_code() As Long
        Get
            Return _category_code
        End Get
        Set(ByVal value As Long)
            _category_code = value
        End Set
    End Property

    ''' <summary>
    ''' Childpresent is a Long, not a Boolean, so any number is stored, and the class never checks
    ''' it against other tasks' Parent values.
    ''' </summary>
    Private _Childpresent As Long
    Public Property Childpresent() As Long
        Get
            Return _Childpresent
        End Get
        Set(ByVal value As Long)
            _Childpresent = value
        End Set
    End Property

    Private _Completion_date As Date
    Public Property Completion_date() As Date
        Get
            Return _Completion_date
        End Get
        Set(ByVal value As Date)
            _Completion_date = value
        End Set
    End Property

    Private _DaysReqd As Double
    Public Property DaysReqd() As Double
        Get
            Return _DaysReqd
        End Get
        Set(ByVal value As Double)
            _DaysReqd = value
        End Set
    End Property

    Private _DayStarted As Long
    Public Property DayStarted() As Long
        Get
            Return _DayStarted
        End Get
        Set(ByVal value As Long)
            _DayStarted = value
        End Set
    End Property

    Private _DaysWorked As Double
    Public Property DaysWorked() As Double
        Get
            Return _DaysWorked
        End Get
        Set(ByVal value As Double)
            _DaysWorked = value
        End Set
    End Property

    Private _EarliestStartday As Long
    Public Property EarliestStartday() As Long
        Get
            Return _EarliestStartday
        End Get
        Set(ByVal value As Long)
            _EarliestStartday = value
        End Set
    End Property

    Private _effdaysworked As Double
    Public Property effdaysworked() As Double
        Get
            Return _effdaysworked
        End Get
        Set(ByVal value As Double)
            _effdaysworked = value
        End Set
    End Property

    Private _estimated_cost As Double
    Public Property estimated_cost() As Double
        Get
            Return _estimated_cost
        End Get
        Set(ByVal value As Double)
            _estimated_cost = value
        End Set
    End Property

    Private _finish_date As Date
    Public Property finish_date() As Date
        Get
            Return _finish_date
        End Get
        Set(ByVal value As Date)
            _finish_date = value
        End Set
    End Property

    Private _inspection_incharge As String
    Public Property inspection_incharge() As String
        Get
            Return _inspection_incharge
        End Get
        Set(ByVal value As String)
            _inspection_incharge = value
        End Set
    End Property

    ''' <summary>
    ''' is_Completed is an Integer while is_started is a String, so the two are tested differently:
    ''' one by numeric comparison, the other by string comparison.
    ''' </summary>
    Private _is_Completed As Integer
    Public Property is_Completed() As Integer
        Get
            Return _is_Completed
        End Get
        Set(ByVal value As Integer)
            _is_Completed = value
        End Set
    End Property

    Private _is_started As String
    Public Property is_started() As String
        Get
            Return _is_started
        End Get
        Set(ByVal value As String)
            _is_started = value
        End Set
    End Property

    ''' <summary>
    ''' Level, Parent, ParentId and Tree_Id are independent fields; Parent and ParentId are separate
    ''' Long values that the class never reconciles.
    ''' </summary>
    Private _Level As Long
    Public Property Level() As Long
        Get
            Return _Level
        End Get
        Set(ByVal value As Long)
            _Level = value
        End Set
    End Property

    Private _LibTaskNo As Long
    Public Property LibTaskNo() As Long
        Get
            Return _LibTaskNo
        End Get
        Set(ByVal value As Long)
            _LibTaskNo = value
        End Set
    End Property

    ''' <summary>
    ''' minimum_qty is a Double with no lower bound, so negative values are accepted.
    ''' </summary>
    Private _minimum_qty As Double
    Public Property minimum_qty() As Double
        Get
            Return _minimum_qty
        End Get
        Set(ByVal value As Double)
            _minimum_qty = value
        End Set
    End Property

    Private _Parent As Long
    Public Property Parent() As Long
        Get
            Return _Parent
        End Get
        Set(ByVal value As Long)
            _Parent = value
        End Set
    End Property

    Private _ParentId As Long
    Public Property ParentId() As Long
        Get
            Return _ParentId
        End Get
        Set(ByVal value As Long)
            _ParentId = value
        End Set
    End Property

    ''' <summary>
    ''' Projno is a Long, while TaskEstimateApproval.ProjNo is an Integer; copying across needs
    ''' CInt, which throws OverflowException above Integer.MaxValue.
    ''' </summary>
    Private _Projno As Long
    Public Property Projno() As Long
        Get
            Return _Projno
        End Get
        Set(ByVal value As Long)
            _Projno = value
        End Set
    End Property
    Private _Start_Date As Date
    Public Property Start_Date() As Date
        Get
            Return _Start_Date
        End Get
        Set(ByVal value As Date)
            _Start_Date = value
        End Set
    End Property


    Private _StartDay As Long
    Public Property StartDay() As Long
        Get
            Return _StartDay
        End Get
        Set(ByVal value As Long)
            _StartDay = value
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

    ''' <summary>
    ''' Task_Type is an Integer rather than TaskTypes, so it can hold any number. Assigning
    ''' TaskTypes.LeafNode stores 4, since enum-to-Integer is a widening conversion, but reading the
    ''' value back as the enum needs CType under Option Strict On.
    ''' </summary>
    Private _Task_Type As Integer
    Public Property Task_Type() As Integer
        Get
            Return _Task_Type
        End Get
        Set(ByVal value As Integer)
            _Task_Type = value
        End Set
    End Property
    ''' <summary>
    ''' The explicit values fix NonLeafNode at 31 and LeafNode at 4; the order of declaration
    ''' carries no numeric meaning, and other integers have no name here.
    ''' </summary>
    Enum TaskTypes
        NonLeafNode = 31
        LeafNode = 4
    End Enum

    Private _tasknm As String
    Public Property tasknm() As String
        Get
            Return _tasknm
        End Get
        Set(ByVal value As String)
            _tasknm = value
        End Set
    End Property

    ''' <summary>
    ''' TaskNo is a Long; LibTaskNo is a separate Long that is never filled from TaskNo.
    ''' </summary>
    Private _TaskNo As Long
    Public Property TaskNo() As Long
        Get
            Return _TaskNo
        End Get
        Set(ByVal value As Long)
            _TaskNo = value
        End Set
    End Property

    ''' <summary>
    ''' time_for_unit_vol is only stored; the class never multiplies it by VolOfWork or any other
    ''' volume.
    ''' </summary>
    Private _time_for_unit_vol As Double
    Public Property time_for_unit_vol() As Double
        Get
            Return _time_for_unit_vol
        End Get
        Set(ByVal value As Double)
            _time_for_unit_vol = value
        End Set
    End Property

    Private _Tree_Id As String
    Public Property Tree_Id() As String
        Get
            Return _Tree_Id
        End Get
        Set(ByVal value As String)
            _Tree_Id = value
        End Set
    End Property

    ''' <summary>
    ''' unit_code/unit_name and unit_codelab/unit_namelab are two code-and-name pairs; each code and
    ''' its name are set separately and never checked against each other.
    ''' </summary>
    Private _unit_code As Long
    Public Property unit_code() As Long
        Get
            Return _unit_code
        End Get
        Set(ByVal value As Long)
            _unit_code = value
        End Set
    End Property

    Private _unit_codelab As Long
    Public Property unit_codelab() As Long
        Get
            Return _unit_codelab
        End Get
        Set(ByVal value As Long)
            _unit_codelab = value
        End Set
    End Property

    Private _unit_name As String
    Public Property unit_name() As String
        Get
            Return _unit_name
        End Get
        Set(ByVal value As String)
            _unit_name = value
        End Set
    End Property

    Private _unit_namelab As String
    Public Property unit_namelab() As String
        Get
            Return _unit_namelab
        End Get
        Set(ByVal value As String)
            _unit_namelab = value
        End Set
    End Property

    ''' <summary>
    ''' VolCode is a String, while the volumes themselves are Double.
    ''' </summary>
    Private _VolCode As String
    Public Property VolCode() As String
        Get
            Return _VolCode
        End Get
        Set(ByVal value As String)
            _VolCode = value
        End Set
    End Property

    ''' <summary>
    ''' volcomplete and VolOfWork are independent, and nothing caps volcomplete at VolOfWork.
    ''' </summary>
    Private _volcomplete As Double
    Public Property volcomplete() As Double
        Get
            Return _volcomplete
        End Get
        Set(ByVal value As Double)
            _volcomplete = value
        End Set
    End Property

    Private _VolOfWork As Double
    Public Property VolOfWork() As Double
        Get
            Return _VolOfWork
        End Get
        Set(ByVal value As Double)
            _VolOfWork = value
        End Set
    End Property

    Private _VolOfWorkLab As Double
    Public Property VolOfWorkLab() As Double
        Get
            Return _VolOfWorkLab
        End Get
        Set(ByVal value As Double)
            _VolOfWorkLab = value
        End Set
    End Property

    ''' <summary>
    ''' workseqno is a Long with no uniqueness check across tasks.
    ''' </summary>
    Private _workseqno As Long
    Public Property workseqno() As Long
        Get
            Return _workseqno
        End Get
        Set(ByVal value As Long)
            _workseqno = value
        End Set
    End Property

End Class
