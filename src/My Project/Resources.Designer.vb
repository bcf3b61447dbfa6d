'------------------------------------------------------------------------------
' Recursos de la aplicación (My.Resources): las imágenes fondo y nfoto.
'------------------------------------------------------------------------------

Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("inscripciones_Taller.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property fondo() As System.Drawing.Bitmap
            Get
                Return Imagen("fondo")
            End Get
        End Property

        Friend ReadOnly Property nfoto() As System.Drawing.Bitmap
            Get
                Return Imagen("nfoto")
            End Get
        End Property

        Private Function Imagen(ByVal nombre As String) As System.Drawing.Bitmap
            Dim datos() As Byte = CType(ResourceManager.GetObject(nombre), Byte())
            Return New System.Drawing.Bitmap(New System.IO.MemoryStream(datos))
        End Function
    End Module
End Namespace
