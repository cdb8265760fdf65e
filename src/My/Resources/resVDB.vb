Namespace My.Resources
    ''' <summary>
    ''' Typed access to the embedded virus databases. Each property returns one database as text,
    ''' one entry per CRLF-separated line.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class resVDB

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("MSN_Virus_Remover.resVDB", GetType(resVDB).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' Program base names in lower case, without extension.
        ''' </summary>
        Friend Shared ReadOnly Property listdump As String
            Get
                Return ResourceManager.GetString("listdump")
            End Get
        End Property

        ''' <summary>
        ''' MD5 hashes of known files in upper-case hex.
        ''' </summary>
        Friend Shared ReadOnly Property md5dump As String
            Get
                Return ResourceManager.GetString("md5dump")
            End Get
        End Property

        ''' <summary>
        ''' Host names in lower case that are disabled in the hosts file.
        ''' </summary>
        Friend Shared ReadOnly Property hostsdump As String
            Get
                Return ResourceManager.GetString("hostsdump")
            End Get
        End Property
    End Class
End Namespace
