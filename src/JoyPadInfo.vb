''' <summary>
''' Holds one snapshot of pad input as 0/1 flags: four directions, eight numbered triggers and
''' Start. JoyPadModule.Stick fills a fresh instance on each call, and callers read it through the
''' properties and GetTrig.
''' </summary>
Public Class JoyPadInfo

    Private fUp As Integer
    Private fDown As Integer
    Private fRight As Integer
    Private fLeft As Integer

    ''' <summary>
    ''' Bounds 0 to 7 give eight slots, one for each of the PAD_INPUT_1 to PAD_INPUT_8 bits that
    ''' Stick maps.
    ''' </summary>
    Private fTrigger(7) As Integer

    Private fStart As Integer

    Public Sub New()

        Dim i As Integer

        fUp = 0
        fDown = 0
        fRight = 0
        fLeft = 0

        For i = 0 To 7
            fTrigger(i) = 0
        Next i

        fStart = 0

    End Sub

    ''' <summary>
    ''' pBtn must lie in 0..7; any other index throws IndexOutOfRangeException.
    ''' </summary>
    Public Function GetTrig(ByVal pBtn As Integer) As Integer

        Return fTrigger(pBtn)

    End Function

    ''' <summary>
    ''' Leaving out pVal stores 0, which clears that trigger.
    ''' </summary>
    Public Sub SetTrig(ByVal pBtn As Integer, Optional ByVal pVal As Integer = 0)

        fTrigger(pBtn) = pVal

    End Sub

    Public Property Up As Integer
        Set(value As Integer)
            fUp = value
        End Set
        Get
            Return fUp
        End Get
    End Property

    Public Property Down As Integer
        Set(value As Integer)
            fDown = value
        End Set
        Get
            Return fDown
        End Get
    End Property

    Public Property Left As Integer
        Set(value As Integer)
            fLeft = value
        End Set
        Get
            Return fLeft
        End Get
    End Property

    Public Property Right As Integer
        Set(value As Integer)
            fRight = value
        End Set
        Get
            Return fRight
        End Get
    End Property

    Public Property Start As Integer
        Set(value As Integer)
            fStart = value
        End Set
        Get
            Return fStart
        End Get
    End Property


End Class
