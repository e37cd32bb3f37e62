Namespace My.Resources

    ''' <summary>
    ''' The strongly typed resources of Resource1.resx.
    ''' </summary>
    Friend Class Resource1

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Y20230312vb_Test_xml_read_check.Resource1", GetType(Resource1).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' The application's icon (Form2, frmVersion).
        ''' </summary>
        Friend Shared ReadOnly Property xml_tag() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("xml_tag"), Global.System.Drawing.Icon)
            End Get
        End Property
    End Class
End Namespace
