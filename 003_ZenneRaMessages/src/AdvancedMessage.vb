Option Strict On

''' <summary>
''' An advanced message which is turned off and on to flash the message. 
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class AdvancedMessage
    Inherits Message


    ''' <summary>
    ''' The list that contains the pages of the message
    ''' </summary>
    ''' <remarks></remarks>
    Private m_PageList As AdvancedPageList


    ''' <summary>
    ''' Creates an advanced message with no pages.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        MyBase.New(TypeEnum.Advanced)
        m_PageList = New AdvancedPageList()

    End Sub


    ''' <summary>
    ''' Gets or Sets the list of pages
    ''' </summary>
    ''' <remarks></remarks>
    Public Property PageList() As AdvancedPageList

        Get

            Return m_PageList

        End Get

        Set(ByVal value As AdvancedPageList)

            If (value Is Nothing) Then

                Throw New ArgumentNullException("PageList")

            End If

            m_PageList = value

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
        Dim copy As AdvancedMessage = CType(MyBase.DeepClone(), AdvancedMessage)

        'Make a deep copy of the pages
        copy.PageList = New AdvancedPageList()
        Dim pageCopy As AdvancedPage

        ' Each page goes through DeepCopy, so the copied pages also get their own fonts.
        For Each page As AdvancedPage In PageList

            pageCopy = CType(page.DeepCopy(), AdvancedPage)
            copy.PageList.Add(pageCopy)

        Next

        Return copy

    End Function

    ''' <summary>
    ''' Override ToString
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String

        Return String.Format("Advanced Message (msg #{0})", Number)

    End Function


    ''' <summary>
    ''' Override equals to match for all values of the message
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean

        Dim otherMessage As AdvancedMessage = TryCast(obj, AdvancedMessage)

        If (otherMessage Is Nothing) Then

            Return MyBase.Equals(obj)

        End If

        ' Only Name, Number, ModuleId and the pages count toward equality. DateRestriction and
        ' Owner do not.
        Dim sameVal As Boolean = _
                    Name.Equals(otherMessage.Name) And _
                    Number = otherMessage.Number And _
                    ModuleId = otherMessage.ModuleId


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

        ' Uses the same inputs as Equals. Xor ignores page order, and two identical pages cancel
        ' out.
        Dim hash As Integer = (Name.GetHashCode() Xor Number) Xor CType(ModuleId, Byte)

        For Each item As AdvancedPage In m_PageList

            hash = hash Xor item.GetHashCode

        Next item


        Return hash


    End Function


End Class
