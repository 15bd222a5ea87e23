Option Strict On
Option Explicit On


Partial Public Class exportarReporte

    '''<summary>
    '''Control scm_general.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents scm_general As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''Control ReportView1.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents ReportView1 As Global.samm_controles.controles_rep_reportView
End Class
