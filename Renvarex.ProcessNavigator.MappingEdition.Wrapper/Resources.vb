Option Explicit On
Option Strict On

Namespace My.Resources

    ''' <summary>
    ''' The add-in's resources. Ribbon is the ribbon markup (Ribbon.xml, embedded in this assembly)
    ''' that Connect.GetCustomUI hands to Visio.
    ''' </summary>
    Friend Module Resources

        Friend ReadOnly Property Ribbon() As String
            Get
                Using objStream As System.IO.Stream = GetType(Resources).Assembly.GetManifestResourceStream("Renvarex.ProcessNavigator.MappingEdition.Wrapper.Ribbon.xml")
                    Using objReader As New System.IO.StreamReader(objStream)
                        Return objReader.ReadToEnd()
                    End Using
                End Using
            End Get
        End Property

    End Module

End Namespace
