Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' Strongly typed access to the resources in Resources.resx.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("UnicodeGaiji2MJCharacter_100.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' The picture that frmVersion shows.
        ''' </summary>
        Friend ReadOnly Property Gaiji_01() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Gaiji_01"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
