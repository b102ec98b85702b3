' Holds shared color settings as module-level fields, reachable without qualification from code
' that imports CommonLib. They are Public variables rather than Const, because a Color structure
' cannot be a constant, so any caller can reassign them at run time.
Imports Microsoft.VisualBasic
Imports System.Drawing
Imports System.Windows
Imports System.Windows.Forms
Imports System.Net.Sockets
Imports EMRS.DataModel


Namespace CommonLib
Partial Public Module GlobalConst

    ''' <summary>
    ''' The cancel and execute back colors are the same light gray, so only the red fore color
    ''' separates them.
    ''' </summary>
    Public MEDNA_CONST_TEXT_INPORDERFORM_DATAGRIDVIEW_CANCELORDER_BACKCOLOR As Color = Color.FromArgb(239, 239, 239)
    Public MEDNA_CONST_TEXT_INPORDERFORM_DATAGRIDVIEW_CANCELORDER_FORECOLOR As Color = Color.FromArgb(205, 40, 40)
    Public MEDNA_CONST_TEXT_INPORDERFORM_DATAGRIDVIEW_EXECUTEORDER_BACKCOLOR As Color = Color.FromArgb(239, 239, 239)
    Public MEDNA_CONST_TEXT_INPORDERFORM_DATAGRIDVIEW_NEWORDER_FORECOLOR As Color = Color.FromArgb(0, 0, 255)
    Public MEDNA_CONST_TEXT_INPORDERFORM_DATAGRIDVIEW_SUBMITORDER_BACKCOLOR As Color = Color.FromArgb(210, 210, 210)
    Public MEDNA_CONST_TEXT_INPORDERFORM_DATAGRIDVIEW_UNSUBMITORDER_BACKCOLOR As Color = Color.FromArgb(255, 255, 255)
    ''' <summary>
    ''' The selected row pairs a dark background with white text from the next line.
    ''' </summary>
    Public MEDNA_CONST_TEXT_INPORDERFORM_DATAGRIDVIEW_SELECTEDORDER_BACKCOLOR As Color = Color.FromArgb(116, 133, 154)
    Public MEDNA_CONST_TEXT_INPORDERFORM_DATAGRIDVIEW_SELECTEDORDER_FORECOLOR As Color = Color.FromArgb(255, 255, 255)
    Public MEDNA_CONST_TEXT_CLINICORDER_DATAGRIDVIEW_PRESC_BACKCOLOR As Color = Color.FromArgb(210, 210, 210)
    Public PRIDE_CONST_TEXT_PRICECOSTTEMPLATEMANAGERFORM_BACKCOLOR As Color = Color.FromArgb(255, 255, 255)

End Module
End Namespace
