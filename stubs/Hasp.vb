' Stand-in for the Sentinel (HASP) licence key API (namespace Aladdin.HASP). No key is attached
' on this machine, so every Login, file read, clock read and info query answers HaspNotFound.
' There is no way to pass it.
Namespace Aladdin.HASP

    Public Enum HaspStatus
        StatusOk = 0
        HaspNotFound = 7
        KeyNotFound = 7
        ContainerNotFound = 7
        FeatureNotFound = 31
    End Enum

    Public Enum HaspFileId
        [ReadOnly] = 65525
    End Enum

    Public Structure HaspFeature
        Public ReadOnly FeatureId As Integer
        Private Sub New(id As Integer)
            FeatureId = id
        End Sub
        Public Shared ReadOnly Property [Default] As HaspFeature
            Get
                Return New HaspFeature(0)
            End Get
        End Property
        Public Shared Function FromFeature(feature As Integer) As HaspFeature
            Return New HaspFeature(feature)
        End Function
    End Structure

    Public Class Hasp
        Public Sub New()
        End Sub
        Public Sub New(feature As HaspFeature)
        End Sub
        ''' <summary>
        ''' Login ignores the vendor code and always returns HaspNotFound, unlike the real Sentinel
        ''' Login, which checks the attached key and returns StatusOk when login succeeds.
        ''' </summary>
        Public Function Login(vendorCode As String) As HaspStatus
            Return HaspStatus.HaspNotFound
        End Function
        Public Function GetFile(fileId As HaspFileId) As HaspFile
            Return New HaspFile()
        End Function
        Public Function GetRtc(ByRef time As Date) As HaspStatus
            Return HaspStatus.HaspNotFound
        End Function
        Public Shared Function GetInfo(scope As String, format As String, vendorCode As String, ByRef info As String) As HaspStatus
            info = Nothing
            Return HaspStatus.HaspNotFound
        End Function
    End Class

    Public Class HaspFile
        Public Property FilePos As Integer
        Public Function IsLoggedIn() As Boolean
            Return False
        End Function
        Public Function Read(buffer As Byte(), offset As Integer, count As Integer) As HaspStatus
            Return HaspStatus.HaspNotFound
        End Function
    End Class

End Namespace
