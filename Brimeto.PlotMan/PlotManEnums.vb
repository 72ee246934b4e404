' The plug-in's own enums.

''' <summary>
''' How the PDFs of a run are split: one per sheet, one per drawing, or one for the whole run.
''' </summary>
Public Enum PlotManConfigType
    FilePerSheet
    FilePerDocument
    SingleFile
End Enum

''' <summary>
''' SHX text as PDF comments. AvailableNotActive and Active are the values of the host's PDFSHX
''' variable; NotAvailable means the host has no such variable.
''' </summary>
Public Enum SHXAsComments
    AvailableNotActive = 0
    Active = 1
    NotAvailable
End Enum
