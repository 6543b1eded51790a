Option Explicit On
Option Infer Off

Imports System.Net.WebRequestMethods


Partial Public Class Start
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Delegates entirely to biax_upgrade_to_3_1, with no steps specific to 2.0.
    ''' </summary>
    Sub biax_upgrade_to_2_0()
        biax_upgrade_to_3_1()
    End Sub

    ''' <summary>
    ''' No layout change of its own: goes on to the 2.0 step.
    ''' </summary>
    Sub biax_upgrade_to_1_9()
        biax_upgrade_to_2_0()
    End Sub

    ''' <summary>
    ''' No layout change of its own: goes on to the 3.2 step.
    ''' </summary>
    Sub biax_upgrade_to_3_1()
        biax_upgrade_to_3_2()
    End Sub

End Class
