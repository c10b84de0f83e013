Option Strict Off
Option Explicit On

' Stand-ins for the decoders of the program's hidden strings. The program reads some 470 of its strings
' (file names, XML names, messages, property names) through decoders that stand nowhere in its files.
' These stand-ins decode nothing: each returns an empty string for every id or code it is given.
' No string is decoded and no plain text is put in the place of one.

''' <summary>Decoder stand-in: decodes nothing, returns an empty string.</summary>
Public NotInheritable Class StringDecoder
    Public Shared Function Decode(ByVal id As Integer) As String
        Return ""
    End Function
End Class

Namespace StringEncryptDecrypt
    ''' <summary>Decoder stand-in: decodes nothing, returns an empty string.</summary>
    Public NotInheritable Class Cipher
        Public Shared Function Decrypt(ByVal id As Integer) As String
            Return ""
        End Function
    End Class
End Namespace

Namespace QuoStrings
    ''' <summary>Decoder stand-in: decodes nothing, returns an empty string.</summary>
    Public NotInheritable Class StringTable
        Public Shared Function GetString(ByVal id As Integer) As String
            Return ""
        End Function
    End Class
End Namespace

''' <summary>Decoder stand-in: decodes nothing, returns an empty string.</summary>
Public NotInheritable Class StringResources
    Public Shared Function GetString(ByVal id As Integer) As String
        Return ""
    End Function
End Class

''' <summary>Decoder stand-in: decodes nothing, returns an empty string.</summary>
Public NotInheritable Class LocaleGreek
    Public Shared Function GetString(ByVal id As Integer) As String
        Return ""
    End Function
End Class

Namespace QuoMath
    ''' <summary>Decoder stand-in: decodes nothing, returns an empty string.</summary>
    Public NotInheritable Class QuoMath
        Public Shared Function sDecode(ByVal code As String) As String
            Return ""
        End Function
    End Class
End Namespace

Namespace Global.EncodedStrings
    ''' <summary>Decoder stand-in: decodes nothing, returns an empty string.</summary>
    Public NotInheritable Class Decoder
        Public Shared Function Decode(ByVal id As Integer) As String
            Return ""
        End Function
    End Class
End Namespace

Namespace Global.X8AfXyTGPNokLBlrSGo
    ''' <summary>Decoder stand-in: decodes nothing, returns an empty string.</summary>
    Public NotInheritable Class wgIx34TnjtEvNLqQiUe
        Public Shared Function XUpTpGVnrT(ByVal id As Integer) As String
            Return ""
        End Function
    End Class
End Namespace

Partial Public Class cPublic

    ''' <summary>Decoder stand-in (cPublic.vb): decodes nothing, returns an empty string.</summary>
    Private Shared Function JxKVIyDd1s(ByVal code As String) As String
        Return ""
    End Function

    ''' <summary>Decoder stand-in (cPublic.FileTypes.vb): decodes nothing, returns an empty string.</summary>
    Private Shared Function cx(ByVal code As String) As String
        Return ""
    End Function

    ''' <summary>Decoder stand-in (cPublic.QT2Import.vb): decodes nothing, returns an empty string.</summary>
    Private Shared Function s240(ByVal id As Integer) As String
        Return ""
    End Function

    ''' <summary>Decoder stand-in (cPublic.OSGrid.vb): decodes nothing, returns an empty string.</summary>
    Private Shared Function qr(ByVal id As qm) As String
        Return ""
    End Function

    ''' <summary>The ids that cPublic.OSGrid.vb hands to qr; their values are not known.</summary>
    Private Enum qm
        HgB7ajmzj
        IQYqKJmGK
        Je_SUz0WY
        Kinx68HKb
        Nz8zpUFB7
        Rt3e7xmNK
        UaWoP7OXh
        VMKm5KFpS
        Y4B4l6UfY
        Y8qv0BsRB
        bnMXvADIg
        jLCgSAfXP
    End Enum

End Class

Partial Public Class frmMain

    ''' <summary>Decoder stand-in (frmMain.MapMouseDownMove.vb): decodes nothing, returns an empty string.</summary>
    Private Shared Function Blr22uuI9tLrIzzZG(ByVal code As String) As String
        Return ""
    End Function

End Class
