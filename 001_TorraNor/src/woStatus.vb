' Work-order and project statuses that SymbrioIntegration compares with int_status;
' the values are MelroroCommon's workorderStatus*/projectStatus* constants.
Public Enum woStatus As Integer
    _Aktiv = MelroroCommon.workorderStatusPagaende
    _Avbruten = MelroroCommon.workorderStatusMakulerad
    _Fakturerad = MelroroCommon.workorderStatusFakturerad
    _Skapad = MelroroCommon.workorderStatusNyinkommen
End Enum

Public Enum ProjectStatus As Integer
    _Aktiv = MelroroCommon.projectStatusPagaende
End Enum
