''' <summary>
''' Event numbers the administration host sends to a module's setup through ActionEvent.
''' </summary>
Friend Enum WizardEvents
    OnCancel = 7
    OnPublish = 1000
    GetPublishErrors = 1001
End Enum
