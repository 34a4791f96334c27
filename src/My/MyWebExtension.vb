#If _MyType <> "Empty" Then

Namespace My

    ''' <summary>
    ''' Module used to define the properties that are available in the My Namespace for Web projects.
    ''' </summary>
    ''' <remarks></remarks>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Module MyWebExtension
        ''' <summary>
        ''' The whole module compiles only when _MyType is not Empty. Each provider gives out
        ''' instances per thread, so concurrent requests do not share one object; Session, Request,
        ''' Response and Server are those of the current request.
        ''' </summary>
        Private ReadOnly s_Computer As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Devices.Computer)
        Private ReadOnly s_Application As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.ApplicationServices.ApplicationBase)
        Private ReadOnly s_User As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.ApplicationServices.WebUser)
        ''' <summary>
        ''' Returns information about the host computer.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
            Get
                ' HideModuleName lets these Friend properties be used as My.Computer, My.Session
                ' and so on, only within this project.
                Return s_Computer.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' Returns information about the current application.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Application() As Global.Microsoft.VisualBasic.ApplicationServices.ApplicationBase
            Get
                Return s_Application.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' Returns information for the current Web user.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property User() As Global.Microsoft.VisualBasic.ApplicationServices.WebUser
            Get
                Return s_User.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' Returns Session object.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Session() As Global.System.Web.SessionState.HttpSessionState
            Get
                Return Global.System.Web.HttpContext.Current.Session
            End Get
        End Property
        ''' <summary>
        ''' Returns the current Request object.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Request() As Global.System.Web.HttpRequest
            Get
                Return Global.System.Web.HttpContext.Current.Request
            End Get
        End Property
        ''' <summary>
        ''' Returns the current Response object.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Response() As Global.System.Web.HttpResponse
            Get
                Return Global.System.Web.HttpContext.Current.Response
            End Get
        End Property
        ''' <summary>
        ''' Returns the Server object.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Server() As Global.System.Web.HttpServerUtility
            Get
                Return Global.System.Web.HttpContext.Current.Server
            End Get
        End Property
    End Module

End Namespace

#End If
