' Animates a twelve-frame loader image for a ribbon control. start flags the bar as running and
' queues a thread-pool worker, and the worker advances the frame index and invalidates the
' add-in's ribbon at a fixed interval. Ribbon image callbacks read currentPic to draw the current
' frame, and halt clears the running flag. The flag, the worker token and the frame index are
' shared between the UI thread and the worker without locking.
Imports Microsoft.Office.Core
Imports System.ComponentModel
Imports System.Threading
Imports System.Drawing

Public Class RibbonProgressBar


    Private m_currentPicIndex As UInt16
    Private m_maxPicIndex As UInt16
    Private m_controlId As String

    Private m_PicList As List(Of String)
    Private m_speed As UInt16
    Private m_shift As UInt16

    Public Property controlId() As String
        Set(ByVal value As String)
            Me.m_controlId = value
        End Set
        Get
            Return Me.m_controlId
        End Get
    End Property

    Public ReadOnly Property currentPic() As Bitmap
        Get
            ' Frame names are looked up in the resource manager at each call, so each frame name
            ' needs a matching bitmap resource.
            Return CType(My.Resources.IxratroRessources.ResourceManager.GetObject(m_PicList(m_currentPicIndex)), Bitmap)
        End Get
    End Property
    Private m_isStarted As Boolean
    ' Stands for the worker that start queued last; an earlier worker that sees another stops.
    Private m_worker As Object
    Public Property isStarted() As Boolean
        Set(ByVal value As Boolean)
            Me.m_isStarted = value
        End Set
        Get
            Return Me.m_isStarted
        End Get
    End Property

    Public Property speed() As UInt16
        Set(ByVal value As UInt16)
            Me.m_speed = value
            ' The interval is in milliseconds per frame, chosen so the full cycle repeats speed
            ' times a second. With 12 frames and speed 2, Floor(1000 / 24) gives a 41 ms shift.
            m_shift = Math.Floor(1000 / (m_PicList.Count * speed))
        End Set
        Get
            Return Me.m_speed
        End Get
    End Property

    Public ReadOnly Property shift() As UInt16
        Get
            Return Me.m_shift
        End Get
    End Property

    Public Sub New(ByVal ctrlId As String)
        Dim baseString As String = "ajax_loader"

        Me.m_PicList = New List(Of String)

        ' Builds the frame names "ajax_loader1" through "ajax_loader12". The list must be filled
        ' before speed is set, because the speed setter divides by its count.
        For i As UInt16 = 1 To 12
            Me.m_PicList.Add(baseString + i.ToString())
        Next

        Me.m_currentPicIndex = 0
        Me.m_maxPicIndex = Me.m_PicList.Count - 1
        Me.m_controlId = ctrlId
        Me.speed = 2

    End Sub

    Public Sub start()

        If Me.isStarted = False Then
            Me.isStarted = True
            ' A fresh token on each start lets a worker left from an earlier start notice it has
            ' been replaced.
            Me.m_worker = New Object
            ThreadPool.QueueUserWorkItem(AddressOf display, Me.m_worker)
        End If
    End Sub

    Public Sub halt()
        Globals.ThisAddIn.appRibbonUI.Invalidate()
        ' The frame index is not reset, so the next start resumes from the frame where the
        ' animation stopped.
        Me.isStarted = False
    End Sub


    Private Sub display(ByVal worker As Object)

        ' The loop exits at the next check after halt clears the flag, or after a later start
        ' queues another worker, so one more frame step can happen.
        While Me.isStarted And worker Is Me.m_worker
            ' Invalidation makes Office call the image callbacks again, which then read the frame
            ' selected by the previous step.
            Globals.ThisAddIn.appRibbonUI.Invalidate()

            ' Wraps from the last index (11) back to 0, so the frames loop.
            If (Me.m_currentPicIndex = Me.m_maxPicIndex) Then
                Me.m_currentPicIndex = 0
            Else
                Me.m_currentPicIndex = Me.m_currentPicIndex + 1
            End If

            Thread.Sleep(Me.shift)

        End While

    End Sub


End Class
