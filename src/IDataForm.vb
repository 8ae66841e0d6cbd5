''' <summary>
''' Each overload is a separate interface member, so an implementing form must supply every one,
''' each with its own Implements clause.
''' </summary>
Public Interface IDataForm

#Region "Public Events"
   Event DataFormClosed(sender As Object, e As EventArgs)
   ''' <summary>
   ''' Handlers receive FormClosingEventArgs, whose Cancel property can stop the form from
   ''' closing.
   ''' </summary>
   Event DataFormClosing(sender As Object, e As FormClosingEventArgs)
   Event DataFormShown(sender As Object, e As EventArgs)
   Event DataObjectChanged(sender As Object, e As EventArgs)
   Event DataObjectDirty(sender As Object, e As EventArgs)
   Event FormModeChanged(sender As Object, e As EventArgs)
#End Region

#Region "Public Methods"
   ' These methods make sure that calls are made to the local version of the call
   Sub ClearForm()
   Sub CloseForm()
   Sub CloseForm(caller As Object)
   Sub DisplayData()
   Sub DisplayData(data As Object)
   ''' <summary>
   ''' The mode type comes from TELTANORSystem, so every implementer depends on that assembly.
   ''' </summary>
   Sub DisplayData(data As Object, mode As TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE)
   Sub EnableDisableFields()
   Sub GetData()
   Sub GetData(parms As Object)
   Sub LoadSettings()
   Function SaveData() As Boolean
   Function SaveData(data As Object) As Boolean
   Sub SaveSettings()
   Sub SetFormMode()
   Sub SetFormMode(mode As TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE)
   Sub SetupIcons()
   Sub ShowForm(caller As Object)
   Sub ShowForm(caller As Object, mode As TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE)
   Function ValidateData() As Boolean
   Function ValidateData(data As Object) As Boolean
#End Region
End Interface
