Option Strict On

''' <summary>
''' A message that will flash on and off at a set rate
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class FlashMessage
    Inherits Message


    ''' <summary>
    ''' Contains the list of pages to display in this message
    ''' </summary>
    ''' <remarks></remarks>
    Private m_PageList As FlashPageList

    ''' <summary>
    ''' The speed the flash message will flash
    ''' </summary>
    ''' <remarks></remarks>
    Private m_FlashRate As Integer

    ''' <summary>
    ''' Time the message will stay on.  Modifies flash rate
    ''' </summary>
    ''' <remarks></remarks>
    Private m_TimeOnPercent As Integer


    ''' <summary>
    ''' Minimum "on time" allowed
    ''' </summary>
    ''' <remarks></remarks>
    Public Const TimeOnMinimum As Integer = 1

    ''' <summary>
    ''' Maximum "on time" allowed
    ''' </summary>
    ''' <remarks></remarks>
    Public Const TimeOnMaximum As Integer = 100

    ''' <summary>
    ''' Guaranteed slowest that this CAN flash
    ''' </summary>
    ''' <remarks></remarks>
    Public Const FlashRateMinimum As Integer = 20

    ''' <summary>
    ''' Guaranteed fastest this can flash
    ''' </summary>
    ''' <remarks></remarks>
    Public Const FlashRateMaximum As Integer = 300


    ''' <summary>
    ''' Creates a flash message with no pages, flashing at the editor's default rate, always on.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        MyBase.New(TypeEnum.Flash)
        m_PageList = New FlashPageList()
        FlashRate = 100
        TimeOnPercent = TimeOnMaximum

    End Sub


    ''' <summary>
    ''' Gets or sets the list of pages to display in this message.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property PageList() As FlashPageList

        Get

            Return m_PageList

        End Get

        Set(ByVal value As FlashPageList)

            If (value Is Nothing) Then

                Throw New ArgumentNullException("PageList")

            End If

            m_PageList = value

        End Set

    End Property

    ''' <summary>
    ''' Gets or sets the speed the flash message will flash
    ''' </summary>
    ''' <remarks></remarks>
    Public Property FlashRate() As Integer

        Get

            Return m_FlashRate

        End Get

        Set(ByVal value As Integer)

            ' The step check runs before the range check, so valid rates are 20, 30 ... 300, 29
            ' values in all. A negative multiple such as -10 passes the step check and is then
            ' rejected by the range check. Both failures give the same message.
            If ((value Mod 10) <> 0) Then

                Throw New ArgumentException( _
                    String.Format("A value of {0} is not valid for FlashRate", value))

            ElseIf (value < FlashRateMinimum Or value > FlashRateMaximum) Then

                Throw New ArgumentException( _
                    String.Format("A value of {0} is not valid for FlashRate", value))


            End If

            m_FlashRate = value

        End Set

    End Property

    ''' <summary>
    ''' Gets or sets how long the message will stay on.  Used to modify flash rate
    ''' </summary>
    ''' <remarks></remarks>
    Public Property TimeOnPercent() As Integer

        Get

            Return m_TimeOnPercent

        End Get

        Set(ByVal value As Integer)

            ' 1 to 100 inclusive, so 0 is rejected.
            If (value < TimeOnMinimum Or value > TimeOnMaximum) Then

                Throw New ArgumentException( _
                    String.Format("A value of {0} is not valid for Time OnPercent", value))


            End If

            m_TimeOnPercent = value

        End Set

    End Property

    ''' <summary>
    ''' Creates a copy of this instance which is distinct from this object.
    ''' </summary>
    ''' <returns>A deep copy of this object.</returns>
    ''' <remarks></remarks>
    Public Overrides Function DeepClone() As Message

        ' The base clone clears Owner but shares the page list, so a new list is built here.
        ' Without it, pages added to the copy would also appear in the original.
        Dim copy As FlashMessage = CType(MyBase.DeepClone(), FlashMessage)

        'Make a deep copy of the pages
        copy.PageList = New FlashPageList()
        Dim pageCopy As FlashPage

        ' Each page goes through DeepCopy, so the copied pages also get their own fonts.
        For Each page As FlashPage In PageList

            pageCopy = CType(page.DeepCopy(), FlashPage)
            copy.PageList.Add(pageCopy)

        Next

        Return copy

    End Function

    ''' <summary>
    ''' Gets the string equivalent of this instance
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String

        Return String.Format("Flash Message (msg #{0})", Number)

    End Function

    ''' <summary>
    ''' Override equals to match for all values of the message
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean

        Dim otherMessage As FlashMessage = TryCast(obj, FlashMessage)

        If (otherMessage Is Nothing) Then

            Return MyBase.Equals(obj)

        End If

        ' And evaluates every operand. DateRestriction and Owner are not part of equality.
        Dim sameVal As Boolean = _
            (Name.Equals(otherMessage.Name) And _
            Number = otherMessage.Number And _
            ModuleId = otherMessage.ModuleId And _
            FlashRate() = otherMessage.FlashRate() And _
            TimeOnPercent() = otherMessage.TimeOnPercent())

        'Check PageList contents
        If (sameVal) Then
            ' Pages are compared by position, so the same pages in another order are not equal.
            If (PageList.Count = otherMessage.PageList.Count) Then

                For i As Integer = 0 To PageList.Count - 1

                    If (Not PageList.Item(i).Equals( _
                            otherMessage.PageList.Item(i))) Then

                        sameVal = False
                        Exit For

                    End If

                Next

            Else

                sameVal = False

            End If

        End If


        Return sameVal


    End Function

    ''' <summary>
    ''' Override GetHashCode 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetHashCode() As Integer

        ' FlashRate and TimeOnPercent are left out, but equal messages still share every input
        ' used here, so the hash agrees with Equals. Xor ignores page order, and two identical
        ' pages cancel out.
        Dim hash As Integer = (Name.GetHashCode() Xor Number) Xor CType(ModuleId, Byte)

        For Each item As FlashPage In m_PageList

            hash = hash Xor item.GetHashCode()

        Next item


        Return hash

    End Function

End Class
