Option Strict Off
Imports SyvoRix.CodeSMART2008_2K3.AdvCodeBuilders.TypeMemberOverride
Imports EnvDTE

Imports SyvoRix.CodeSMART2008_2K3.Globals


Partial Friend Class TypeMemberOverride
	Inherits System.Windows.Forms.Form
    Partial Private Class CGenerateCode

        Partial Private Class EnvDTEHelper

        End Class

    End Class
End Class
