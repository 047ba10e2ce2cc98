Option Strict On
Namespace Designer.CustomDataGrid

    ''' <summary>
    ''' Members count up from zero, so inserting one shifts every later value.
    ''' </summary>
    Public Enum CommandType
        ApplyTabContainer = 0 'This order is used for menu ordering
        RemoveTabContainer
        CodeTelescope
        DocTelescope
        SetInsertMI
        SetInsertMenu
        SetPanelWizardMI
        ShowPropertyDialog
        Rename
        QuickEditUpdate
    End Enum

End Namespace
