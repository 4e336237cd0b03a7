' Stand-in for the analyzer's application API (com.sap.bi.et.analyzer.api), an outside assembly
' that can't be had: the application's properties and data providers, the server messages and the
' exceptions the variable screen catches. Only the members the dialogs call are here.

Namespace com.sap.bi.et.analyzer.api

    ''' <summary>
    ''' The host application: its properties and the data providers of the open queries.
    ''' </summary>
    Public Class BExApplication
        Private pProperties As New BExApplicationProperties
        Private pDataProviders As New ArrayList

        Public ReadOnly Property Properties() As BExApplicationProperties
            Get
                Return pProperties
            End Get
        End Property

        ''' <summary>
        ''' BExDataProvider entries, one per open query.
        ''' </summary>
        Public ReadOnly Property DataProviders() As ArrayList
            Get
                Return pDataProviders
            End Get
        End Property

        ''' <summary>
        ''' Thrown by every server call once the connection to the reporting server is gone.
        ''' </summary>
        Public Class BExConnectionLostException
            Inherits Exception

            Public Sub New(ByVal iMessage As String)
                MyBase.New(iMessage)
            End Sub
        End Class

        Public Class BExClientSideException
            Inherits Exception

            Public Sub New(ByVal iMessage As String)
                MyBase.New(iMessage)
            End Sub
        End Class
    End Class

    Public Class BExApplicationProperties
        Private pShowPersVariables As Boolean

        Public Property ShowPersVariables() As Boolean
            Get
                Return pShowPersVariables
            End Get
            Set(ByVal Value As Boolean)
                pShowPersVariables = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A query opened in the host, named, whose request carries the query's Handle.
    ''' </summary>
    Public Class BExDataProvider
        Private pName As String
        Private pRequest As BExRequest

        Public Sub New(ByVal iName As String, ByVal iHandle As String)
            pName = iName
            pRequest = New BExRequest(iHandle)
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return pName
            End Get
        End Property

        Public ReadOnly Property Request() As BExRequest
            Get
                Return pRequest
            End Get
        End Property
    End Class

    Public Class BExRequest
        Private pHandle As String

        Public Sub New(ByVal iHandle As String)
            pHandle = iHandle
        End Sub

        Public ReadOnly Property Handle() As String
            Get
                Return pHandle
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The messages of the last server call.
    ''' </summary>
    Public Class BExMessages
        Inherits CollectionBase

        Public Sub Add(ByVal iMessage As BExMessage)
            List.Add(iMessage)
        End Sub
    End Class

    Public Class BExMessage
        ''' <summary>
        ''' The server's message types. Error is the provider's BICS_PROV_MSG_ERROR and
        ''' Critical_Error its BICS_PROV_MSG_ABORT, one type under two names each.
        ''' </summary>
        Public Enum MessageType
            Success
            Information
            Info = Information
            Warning
            [Error]
            BICS_PROV_MSG_ERROR = [Error]
            Critical_Error
            BICS_PROV_MSG_ABORT = Critical_Error
            BICS_PROV_MSG_EXCEPTION
        End Enum

        Public MsgTy As MessageType
        ''' <summary>
        ''' Message class and number, which identify the message's long text.
        ''' </summary>
        Public Arbgb As String
        Public TextNR As String
        Public Text As String
        Public MSGV1 As String
        Public MSGV2 As String
        Public MSGV3 As String
        Public MSGV4 As String
    End Class

End Namespace
