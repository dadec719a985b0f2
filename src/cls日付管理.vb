Namespace cls日付管理
    ''' <summary>
    ''' 日付管理: the week's first day, the fiscal start and the closing day that dates are counted by.
    ''' </summary>
    Public Class mcls日付管理
        Public mint週開始 As Integer
        Public mint期首 As Integer
        Public mint締日 As Integer
    End Class
End Namespace
