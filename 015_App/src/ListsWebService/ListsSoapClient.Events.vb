' Part of the Lists SOAP client (ListsSoapClient in Reference.vb): the completion delegates and the event
' argument classes its events name. An operation that returns a node takes its Result from
' WebServiceResults.XmlCallCompletedEventArgs; the others carry their own typed Result.
Namespace ListsWebService

    Public Delegate Sub AsyncHandler30(ByVal sender As Object, ByVal e As AsyncEventArgs30)
    Public Delegate Sub AsyncHandler02(ByVal sender As Object, ByVal e As AsyncEventArgs02)
    Public Delegate Sub AsyncHandler17(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    Public Delegate Sub AsyncHandler09(ByVal sender As Object, ByVal e As AddListCompletedEventArgs)
    Public Delegate Sub AsyncHandler28(ByVal sender As Object, ByVal e As AddListFromFeatureCompletedEventArgs)
    Public Delegate Sub AsyncHandler25(ByVal sender As Object, ByVal e As AsyncEventArgs25)
    Public Delegate Sub AsyncHandler10(ByVal sender As Object, ByVal e As AsyncEventArgs10)
    Public Delegate Sub AsyncHandler15(ByVal sender As Object, ByVal e As AsyncEventArgs15)
    Public Delegate Sub AsyncHandler12(ByVal sender As Object, ByVal e As AsyncEventArgs12)
    Public Delegate Sub AsyncHandler04(ByVal sender As Object, ByVal e As AsyncEventArgs04)
    Public Delegate Sub AsyncHandler03(ByVal sender As Object, ByVal e As AsyncEventArgs03)
    Public Delegate Sub AsyncHandler08(ByVal sender As Object, ByVal e As AsyncEventArgs08)
    Public Delegate Sub AsyncHandler27(ByVal sender As Object, ByVal e As AsyncEventArgs27)
    Public Delegate Sub AsyncHandler16(ByVal sender As Object, ByVal e As AddDiscussionBoardItemCompletedEventArgs)
    Public Delegate Sub AsyncHandler26(ByVal sender As Object, ByVal e As AddWikiPageCompletedEventArgs)
    Public Delegate Sub AsyncHandler18(ByVal sender As Object, ByVal e As AsyncEventArgs18)
    Public Delegate Sub AsyncHandler29(ByVal sender As Object, ByVal e As AddAttachmentCompletedEventArgs)
    Public Delegate Sub AsyncHandler23(ByVal sender As Object, ByVal e As AsyncEventArgs23)
    Public Delegate Sub AsyncHandler19(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    Public Delegate Sub AsyncHandler05(ByVal sender As Object, ByVal e As AsyncEventArgs05)
    Public Delegate Sub AsyncHandler31(ByVal sender As Object, ByVal e As AsyncEventArgs31)
    Public Delegate Sub AsyncHandler14(ByVal sender As Object, ByVal e As AsyncEventArgs14)
    Public Delegate Sub AsyncHandler11(ByVal sender As Object, ByVal e As AsyncEventArgs11)
    Public Delegate Sub AsyncHandler07(ByVal sender As Object, ByVal e As AsyncEventArgs07)
    Public Delegate Sub AsyncHandler20(ByVal sender As Object, ByVal e As AsyncEventArgs20)
    Public Delegate Sub AsyncHandler06(ByVal sender As Object, ByVal e As AsyncEventArgs06)
    Public Delegate Sub AsyncHandler01(ByVal sender As Object, ByVal e As AsyncEventArgs01)
    Public Delegate Sub AsyncHandler13(ByVal sender As Object, ByVal e As AsyncEventArgs13)
    Public Delegate Sub AsyncHandler24(ByVal sender As Object, ByVal e As AsyncEventArgs24)
    Public Delegate Sub AsyncHandler32(ByVal sender As Object, ByVal e As AsyncEventArgs32)
    Public Delegate Sub AsyncHandler21(ByVal sender As Object, ByVal e As AsyncEventArgs21)
    Public Delegate Sub AsyncHandler22(ByVal sender As Object, ByVal e As ApplyContentTypeToListCompletedEventArgs)

    Public Class AsyncEventArgs30
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class AsyncEventArgs02
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class AddListCompletedEventArgs
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class AddListFromFeatureCompletedEventArgs
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class AsyncEventArgs25
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class AsyncEventArgs10
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class AsyncEventArgs15
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class AsyncEventArgs12
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class AsyncEventArgs04
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class AsyncEventArgs03
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class AsyncEventArgs08
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class AsyncEventArgs27
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class AddDiscussionBoardItemCompletedEventArgs
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class AddWikiPageCompletedEventArgs
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class AsyncEventArgs18
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class AddAttachmentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CStr(Me.results(0))
            End Get
        End Property
    End Class

    Public Class AsyncEventArgs23
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class AsyncEventArgs05
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary()
                Return CBool(Me.results(0))
            End Get
        End Property
    End Class

    Public Class AsyncEventArgs31
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary()
                Return CBool(Me.results(0))
            End Get
        End Property
    End Class

    Public Class AsyncEventArgs14
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary()
                Return CBool(Me.results(0))
            End Get
        End Property
    End Class

    Public Class AsyncEventArgs11
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class AsyncEventArgs07
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class AsyncEventArgs20
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class AsyncEventArgs06
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CStr(Me.results(0))
            End Get
        End Property
    End Class

    Public Class AsyncEventArgs01
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class AsyncEventArgs13
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class AsyncEventArgs24
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class AsyncEventArgs32
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class AsyncEventArgs21
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class ApplyContentTypeToListCompletedEventArgs
        Inherits WebServiceResults.XmlCallCompletedEventArgs

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

End Namespace
