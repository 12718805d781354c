' Defines event-argument classes and handler delegates for asynchronous web service calls. When a
' call completes, a handler of the matching delegate receives the sender and an args object. That
' object keeps the raw results array along with the error, cancellation flag and user state passed
' to AsyncCompletedEventArgs. Reading Result first rethrows any stored error or cancellation, then
' returns the first result element as a String. Option Strict makes that conversion an explicit
' CType.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.ixlato.www
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Get_Log_PathCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The return value of the call is expected in element 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The results array is stored as given, so a Nothing or empty array only fails later, when
        ''' Result reads element 0.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' This throws a TargetInvocationException wrapping the stored error, or an
                ' InvalidOperationException if the call was cancelled, before results is touched.
                Me.RaiseExceptionIfNecessary
                ' A Nothing element returns Nothing, and a non-String element throws
                ' InvalidCastException.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Get_Version_InformationCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Follows the same pattern as the log-path args, with the call's return value in element
        ''' 0.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Checking for an error or cancellation first keeps a failed call from being read
                ' as a missing value.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handlers receive the completed log-path call's args and should read Result only inside a
    ''' Try, since it rethrows failures.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub Get_Log_PathCompletedEventHandler(ByVal sender As Object, ByVal e As Get_Log_PathCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub Get_Version_InformationCompletedEventHandler(ByVal sender As Object, ByVal e As Get_Version_InformationCompletedEventArgs)
    
    ''' <summary>
    ''' This delegate has the same shape as the other handlers and is typed to the error-message
    ''' call's own args class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub Set_Error_MessageCompletedEventHandler(ByVal sender As Object, ByVal e As Set_Error_MessageCompletedEventArgs)
    
End Namespace
