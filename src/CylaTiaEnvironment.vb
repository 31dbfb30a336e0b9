''' <summary>
''' Reports facts about the running installation: the process bit depth, a display version string
''' and the licensed edition, the last two read through CylaTiaRegistry. The version string is kept
''' in a field once found, while the edition is recomputed on each access.
''' </summary>
Public Enum PlatformBitDepth
    Platform32Bit = 0
    Platform64Bit = 1
End Enum

Public Class CylaTiaEnvironment
    Private Shared _VersionDisplay As String

    Public Shared ReadOnly Property PlatformBitDepth As PlatformBitDepth
        Get

            ' IntPtr.Size is 8 in a 64-bit process and 4 in a 32-bit one, so this reflects the
            ' process, not the operating system.
            Return IIf(IntPtr.Size > 4, PlatformBitDepth.Platform64Bit, PlatformBitDepth.Platform32Bit)
        End Get
    End Property

    Public Shared ReadOnly Property PlatformIs64Bit As Boolean
        Get
            Return (PlatformBitDepth = PlatformBitDepth.Platform64Bit)
        End Get
    End Property

    'HKEY_LOCAL_MACHINE\SOFTWARE\CylaTia\CylaTia\Registration, "Product Version String"
    Public Shared ReadOnly Property VersionDisplay As String
        Get
            If String.IsNullOrEmpty(_VersionDisplay) Then
                ' Tries Product Version String, then Enterprise Version, Professional Version and
                ' Version, keeping the first non-empty one; if all are empty the next call tries
                ' again.
                _VersionDisplay = CStr(CylaTiaRegistry.GetValue("Registration", "Product Version String"))
                If String.IsNullOrEmpty(_VersionDisplay) Then
                    _VersionDisplay = CStr(CylaTiaRegistry.GetValue(String.Empty, "Enterprise Version"))
                    If String.IsNullOrEmpty(_VersionDisplay) Then
                        _VersionDisplay = CStr(CylaTiaRegistry.GetValue(String.Empty, "Professional Version"))
                        If String.IsNullOrEmpty(_VersionDisplay) Then
                            _VersionDisplay = CStr(CylaTiaRegistry.GetValue(String.Empty, "Version"))
                        End If
                    End If
                End If
            End If
            Return _VersionDisplay
        End Get
    End Property

    Public Shared ReadOnly Property Edition As CylaTiaEdition
        Get
            Dim EditionEnumValue As CylaTiaEdition = CylaTiaEdition.Standard

            Try
                Dim EditionCode As Integer = CInt(CylaTiaRegistry.GetValue("Registration", "Product Code"))
                ' Rounds the code to the nearest hundred: 712 gives 7.12, then 7, then 700
                ' (Premium), and 260 gives 2.6, then 3, then 300.
                EditionCode = CInt(EditionCode / 100)
                EditionCode *= 100

                EditionEnumValue = CType(EditionCode, CylaTiaEdition)

            Catch ex As Exception
                ' A product code that cannot be converted to an Integer falls back to Standard.
                EditionEnumValue = CylaTiaEdition.Standard
            End Try
            Return EditionEnumValue
        End Get
    End Property

End Class

Public Enum CylaTiaEdition
    Standard = 100
    Professional = 200
    Enterprise = 300
    Premium = 700
End Enum
