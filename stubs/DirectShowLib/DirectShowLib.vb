' Stand-in for DirectShowLib (the .NET wrapper of Windows DirectShow camera capture), a device
' interface that Mono cannot reach. The device enumerator finds no video input device, so the
' program's capture code reports that no camera is present; the graph objects accept every call but
' a missing filter.
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes

Namespace DirectShowLib
    Public Enum CDef
        None = 0
    End Enum

    Public Enum OABool
        [False] = 0
        [True] = -1
    End Enum

    <Flags>
    Public Enum WindowStyle
        Child = &H40000000
        ClipSiblings = &H4000000
        ClipChildren = &H2000000
    End Enum

    Public Enum EventCode
        Complete = 1
    End Enum

    Public NotInheritable Class FilterCategory
        Public Shared ReadOnly VideoInputDevice As New Guid("860bb310-5d01-11d0-bd3b-00a0c911ce86")
    End Class

    Public NotInheritable Class PinCategory
        Public Shared ReadOnly Preview As New Guid("fb6c4282-0353-11d1-905f-0000c0cc16ba")
    End Class

    Public NotInheritable Class MediaType
        Public Shared ReadOnly Video As New Guid("73646976-0000-0010-8000-00aa00389b71")
    End Class

    Public NotInheritable Class DsError
        Public Shared Sub ThrowExceptionForHR(hr As Integer)
            If hr < 0 Then Marshal.ThrowExceptionForHR(hr)
        End Sub
    End Class

    Public Interface IBaseFilter
    End Interface

    Public Interface IGraphBuilder
        Function AddFilter(pFilter As IBaseFilter, pName As String) As Integer
    End Interface

    Public Interface ICaptureGraphBuilder2
        Function SetFiltergraph(pfg As IGraphBuilder) As Integer
        Function RenderStream(PinCategory As Guid, MediaType As Guid, pSource As Object, pfCompressor As IBaseFilter, pfRenderer As IBaseFilter) As Integer
    End Interface

    Public Interface IMediaControl
        Function Run() As Integer
        Function Pause() As Integer
        Function StopWhenReady() As Integer
    End Interface

    Public Interface IVideoWindow
        Function put_Owner(hwnd As IntPtr) As Integer
        Function put_WindowStyle(style As WindowStyle) As Integer
        Function put_Visible(visible As OABool) As Integer
        Function NotifyOwnerMessage(hwnd As IntPtr, msg As Integer, wParam As Integer, lParam As Integer) As Integer
        Function SetWindowPosition(left As Integer, top As Integer, width As Integer, height As Integer) As Integer
    End Interface

    Public Interface IMediaEventEx
        Function SetNotifyWindow(hwnd As IntPtr, lMsg As Integer, lInstanceData As IntPtr) As Integer
        Function GetEvent(ByRef lEventCode As EventCode, ByRef lParam1 As Integer, ByRef lParam2 As Integer, msTimeout As Integer) As Integer
        Function FreeEventParams(lEvCode As EventCode, lParam1 As Integer, lParam2 As Integer) As Integer
    End Interface

    Public Interface ICreateDevEnum
        Function CreateClassEnumerator(clsidDeviceClass As Guid, ByRef ppEnumMoniker As IEnumMoniker, dwFlags As CDef) As Integer
    End Interface

    ''' <summary>No capture devices here: the category is empty (S_FALSE and no enumerator).</summary>
    Public Class CreateDevEnum
        Implements ICreateDevEnum

        ''' <summary>
        ''' The class GUID and flags are ignored here; DirectShow's system device enumerator instead
        ''' returns an enumerator over the installed devices of that class, and S_FALSE only when
        ''' the class has none.
        ''' </summary>
        Public Function CreateClassEnumerator(clsidDeviceClass As Guid, ByRef ppEnumMoniker As IEnumMoniker, dwFlags As CDef) As Integer Implements ICreateDevEnum.CreateClassEnumerator
            ppEnumMoniker = Nothing
            Return 1
        End Function
    End Class

    Public Class FilterGraph
        Implements IGraphBuilder, IMediaControl, IVideoWindow, IMediaEventEx

        ''' <summary>A filter is taken into the graph; none (no camera found) is E_POINTER.</summary>
        Public Function AddFilter(pFilter As IBaseFilter, pName As String) As Integer Implements IGraphBuilder.AddFilter
            If pFilter Is Nothing Then Return &H80004003
            Return 0
        End Function

        ''' <summary>
        ''' Nothing starts: this stub returns S_OK (0) without running any filter or showing video,
        ''' whereas DirectShow's filter graph manager runs the graph and renders into the owner
        ''' window.
        ''' </summary>
        Public Function Run() As Integer Implements IMediaControl.Run
            Return 0
        End Function

        Public Function Pause() As Integer Implements IMediaControl.Pause
            Return 0
        End Function

        Public Function StopWhenReady() As Integer Implements IMediaControl.StopWhenReady
            Return 0
        End Function

        Public Function put_Owner(hwnd As IntPtr) As Integer Implements IVideoWindow.put_Owner
            Return 0
        End Function

        Public Function put_WindowStyle(style As WindowStyle) As Integer Implements IVideoWindow.put_WindowStyle
            Return 0
        End Function

        Public Function put_Visible(visible As OABool) As Integer Implements IVideoWindow.put_Visible
            Return 0
        End Function

        Public Function NotifyOwnerMessage(hwnd As IntPtr, msg As Integer, wParam As Integer, lParam As Integer) As Integer Implements IVideoWindow.NotifyOwnerMessage
            Return 0
        End Function

        Public Function SetWindowPosition(left As Integer, top As Integer, width As Integer, height As Integer) As Integer Implements IVideoWindow.SetWindowPosition
            Return 0
        End Function

        Public Function SetNotifyWindow(hwnd As IntPtr, lMsg As Integer, lInstanceData As IntPtr) As Integer Implements IMediaEventEx.SetNotifyWindow
            Return 0
        End Function

        ''' <summary>No events are queued: E_ABORT.</summary>
        Public Function GetEvent(ByRef lEventCode As EventCode, ByRef lParam1 As Integer, ByRef lParam2 As Integer, msTimeout As Integer) As Integer Implements IMediaEventEx.GetEvent
            Return &H80004004
        End Function

        Public Function FreeEventParams(lEvCode As EventCode, lParam1 As Integer, lParam2 As Integer) As Integer Implements IMediaEventEx.FreeEventParams
            Return 0
        End Function
    End Class

    Public Class CaptureGraphBuilder2
        Implements ICaptureGraphBuilder2

        Public Function SetFiltergraph(pfg As IGraphBuilder) As Integer Implements ICaptureGraphBuilder2.SetFiltergraph
            Return 0
        End Function

        ''' <summary>
        ''' All arguments are ignored and no pins are connected; DirectShow's capture graph builder
        ''' builds and connects the filter chain from the source to a renderer.
        ''' </summary>
        Public Function RenderStream(PinCategory As Guid, MediaType As Guid, pSource As Object, pfCompressor As IBaseFilter, pfRenderer As IBaseFilter) As Integer Implements ICaptureGraphBuilder2.RenderStream
            Return 0
        End Function
    End Class

    ''' <summary>Registration of a graph in the running object table: nothing to register here.</summary>
    Public Class DsROTEntry
        Implements IDisposable

        Public Sub New(graph As Object)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
