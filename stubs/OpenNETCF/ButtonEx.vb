' Stands in for OpenNETCF.Windows.Forms.ButtonEx and OpenNETCF.Drawing.ContentAlignment (OpenNETCF
' Smart Device Framework): a System.Windows.Forms.Button that draws its image and its text each at
' its own alignment.

Namespace OpenNETCF.Drawing

    ''' <summary>
    ''' Same values as System.Drawing.ContentAlignment.
    ''' </summary>
    Public Enum ContentAlignment
        TopCenter = 2
        MiddleLeft = 16
        MiddleCenter = 32
        MiddleRight = 64
        BottomCenter = 512
    End Enum

End Namespace

Namespace OpenNETCF.Windows.Forms

    Public Class ButtonEx
        Inherits System.Windows.Forms.Button

        Private mBorderStyle As System.Windows.Forms.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D

        Public Shadows Property ImageAlign() As OpenNETCF.Drawing.ContentAlignment
            Get
                Return CType(MyBase.ImageAlign, OpenNETCF.Drawing.ContentAlignment)
            End Get
            Set(ByVal value As OpenNETCF.Drawing.ContentAlignment)
                MyBase.ImageAlign = CType(value, System.Drawing.ContentAlignment)
            End Set
        End Property

        Public Shadows Property TextAlign() As OpenNETCF.Drawing.ContentAlignment
            Get
                Return CType(MyBase.TextAlign, OpenNETCF.Drawing.ContentAlignment)
            End Get
            Set(ByVal value As OpenNETCF.Drawing.ContentAlignment)
                MyBase.TextAlign = CType(value, System.Drawing.ContentAlignment)
            End Set
        End Property

        ''' <summary>
        ''' Fixed3D: a raised button; any other style: a flat one.
        ''' </summary>
        Public Property BorderStyle() As System.Windows.Forms.BorderStyle
            Get
                Return mBorderStyle
            End Get
            Set(ByVal value As System.Windows.Forms.BorderStyle)
                mBorderStyle = value
                If value = System.Windows.Forms.BorderStyle.Fixed3D Then
                    Me.FlatStyle = System.Windows.Forms.FlatStyle.Standard
                Else
                    Me.FlatStyle = System.Windows.Forms.FlatStyle.Flat
                End If
            End Set
        End Property

        ''' <summary>
        ''' Raises Click while the button is enabled, also when it is hidden or its form not yet
        ''' shown (Button.PerformClick would do nothing then).
        ''' </summary>
        Public Shadows Sub PerformClick()
            If Me.Enabled Then Me.OnClick(EventArgs.Empty)
        End Sub

    End Class

End Namespace
