Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Public Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SQLLocator.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Public ReadOnly Property BinocularsApplicationIcon() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("BinocularsApplicationIcon", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Public ReadOnly Property BrowseDatabase() As String
            Get
                Return ResourceManager.GetString("BrowseDatabase", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property BuildQueryForCount() As String
            Get
                Return ResourceManager.GetString("BuildQueryForCount", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property BuildQueryForCountTempdb() As String
            Get
                Return ResourceManager.GetString("BuildQueryForCountTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property BuildQueryForDelete() As String
            Get
                Return ResourceManager.GetString("BuildQueryForDelete", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property BuildQueryForDeleteTempdb() As String
            Get
                Return ResourceManager.GetString("BuildQueryForDeleteTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property BuildQueryForExistence() As String
            Get
                Return ResourceManager.GetString("BuildQueryForExistence", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property BuildQueryForExistenceTempdb() As String
            Get
                Return ResourceManager.GetString("BuildQueryForExistenceTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property BuildQueryForGettingData() As String
            Get
                Return ResourceManager.GetString("BuildQueryForGettingData", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property BuildQueryForGettingDataTempdb() As String
            Get
                Return ResourceManager.GetString("BuildQueryForGettingDataTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property BuildQueryForSelect() As String
            Get
                Return ResourceManager.GetString("BuildQueryForSelect", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property BuildQueryForSelectTempdb() As String
            Get
                Return ResourceManager.GetString("BuildQueryForSelectTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property BuildQueryForUpdate() As String
            Get
                Return ResourceManager.GetString("BuildQueryForUpdate", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property BuildQueryForUpdateTempdb() As String
            Get
                Return ResourceManager.GetString("BuildQueryForUpdateTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property CharacterMapSetup() As String
            Get
                Return ResourceManager.GetString("CharacterMapSetup", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property CharacterMapSetupTempdb() As String
            Get
                Return ResourceManager.GetString("CharacterMapSetupTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property CheckArchival() As String
            Get
                Return ResourceManager.GetString("CheckArchival", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property CheckArchivalTempdb() As String
            Get
                Return ResourceManager.GetString("CheckArchivalTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property CheckConnection() As String
            Get
                Return ResourceManager.GetString("CheckConnection", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property CreateDatabase() As String
            Get
                Return ResourceManager.GetString("CreateDatabase", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property DatabaseProperties() As String
            Get
                Return ResourceManager.GetString("DatabaseProperties", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property DataTypeSetup() As String
            Get
                Return ResourceManager.GetString("DataTypeSetup", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property DataTypeSetupTempdb() As String
            Get
                Return ResourceManager.GetString("DataTypeSetupTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property ListColumnSchema() As String
            Get
                Return ResourceManager.GetString("ListColumnSchema", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property ListColumnSchemaTempdb() As String
            Get
                Return ResourceManager.GetString("ListColumnSchemaTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property ListQueryForExistenceObjects() As String
            Get
                Return ResourceManager.GetString("ListQueryForExistenceObjects", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property ListQueryForExistenceObjectsTempdb() As String
            Get
                Return ResourceManager.GetString("ListQueryForExistenceObjectsTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property NoiseWordSetup() As String
            Get
                Return ResourceManager.GetString("NoiseWordSetup", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property NoiseWordSetupTempdb() As String
            Get
                Return ResourceManager.GetString("NoiseWordSetupTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property PermissionMaint() As String
            Get
                Return ResourceManager.GetString("PermissionMaint", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property PopulateCaseColumnLists() As String
            Get
                Return ResourceManager.GetString("PopulateCaseColumnLists", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property PopulateCaseColumnListsTempdb() As String
            Get
                Return ResourceManager.GetString("PopulateCaseColumnListsTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property PopulateColumnLists() As String
            Get
                Return ResourceManager.GetString("PopulateColumnLists", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property PopulateColumnListsTempdb() As String
            Get
                Return ResourceManager.GetString("PopulateColumnListsTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property PopulateDBObjects() As String
            Get
                Return ResourceManager.GetString("PopulateDBObjects", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property PopulateDBObjectsTempdb() As String
            Get
                Return ResourceManager.GetString("PopulateDBObjectsTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property PopulatePKCaseColumnList() As String
            Get
                Return ResourceManager.GetString("PopulatePKCaseColumnList", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property PopulatePKCaseColumnListTempdb() As String
            Get
                Return ResourceManager.GetString("PopulatePKCaseColumnListTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property PopulatePKWhereColumnList() As String
            Get
                Return ResourceManager.GetString("PopulatePKWhereColumnList", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property PopulatePKWhereColumnListTempdb() As String
            Get
                Return ResourceManager.GetString("PopulatePKWhereColumnListTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property PopulateUniqueIndexes() As String
            Get
                Return ResourceManager.GetString("PopulateUniqueIndexes", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property PopulateUniqueIndexesTempdb() As String
            Get
                Return ResourceManager.GetString("PopulateUniqueIndexesTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property ProjectConfigurationMaint() As String
            Get
                Return ResourceManager.GetString("ProjectConfigurationMaint", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property ProjectConfigurationMaintTempdb() As String
            Get
                Return ResourceManager.GetString("ProjectConfigurationMaintTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property ProjectDatabaseMaint() As String
            Get
                Return ResourceManager.GetString("ProjectDatabaseMaint", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property ProjectDatabaseMaintTempdb() As String
            Get
                Return ResourceManager.GetString("ProjectDatabaseMaintTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property ProjectDatabaseSpecifiedTableAdd() As String
            Get
                Return ResourceManager.GetString("ProjectDatabaseSpecifiedTableAdd", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property ProjectDatabaseSpecifiedTableAddTempdb() As String
            Get
                Return ResourceManager.GetString("ProjectDatabaseSpecifiedTableAddTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property ProjectDatabaseSpecifiedTableMaint() As String
            Get
                Return ResourceManager.GetString("ProjectDatabaseSpecifiedTableMaint", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property ProjectDatabaseSpecifiedTableMaintTempdb() As String
            Get
                Return ResourceManager.GetString("ProjectDatabaseSpecifiedTableMaintTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property ProjectSchema() As String
            Get
                Return ResourceManager.GetString("ProjectSchema", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property ProjectSchemaTempdb() As String
            Get
                Return ResourceManager.GetString("ProjectSchemaTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property ProjectSearchClauseSetup() As String
            Get
                Return ResourceManager.GetString("ProjectSearchClauseSetup", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property ProjectSearchClauseSetupTempdb() As String
            Get
                Return ResourceManager.GetString("ProjectSearchClauseSetupTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property ProjectSetup() As String
            Get
                Return ResourceManager.GetString("ProjectSetup", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property ProjectSetupTempdb() As String
            Get
                Return ResourceManager.GetString("ProjectSetupTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property RemoveRepositoryObjects() As String
            Get
                Return ResourceManager.GetString("RemoveRepositoryObjects", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property RepositorySettingSetup() As String
            Get
                Return ResourceManager.GetString("RepositorySettingSetup", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property RepositorySettingSetupTempdb() As String
            Get
                Return ResourceManager.GetString("RepositorySettingSetupTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property RunQueryForCount() As String
            Get
                Return ResourceManager.GetString("RunQueryForCount", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property RunQueryForCountTempdb() As String
            Get
                Return ResourceManager.GetString("RunQueryForCountTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property RunQueryForCreatingTable() As String
            Get
                Return ResourceManager.GetString("RunQueryForCreatingTable", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property RunQueryForCreatingTableTempdb() As String
            Get
                Return ResourceManager.GetString("RunQueryForCreatingTableTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property RunQueryForDelete() As String
            Get
                Return ResourceManager.GetString("RunQueryForDelete", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property RunQueryForDeleteTempdb() As String
            Get
                Return ResourceManager.GetString("RunQueryForDeleteTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property RunQueryForExistence() As String
            Get
                Return ResourceManager.GetString("RunQueryForExistence", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property RunQueryForExistenceTempdb() As String
            Get
                Return ResourceManager.GetString("RunQueryForExistenceTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property RunQueryForGettingData() As String
            Get
                Return ResourceManager.GetString("RunQueryForGettingData", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property RunQueryForGettingDataTempdb() As String
            Get
                Return ResourceManager.GetString("RunQueryForGettingDataTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property RunQueryForSelect() As String
            Get
                Return ResourceManager.GetString("RunQueryForSelect", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property RunQueryForSelectTempdb() As String
            Get
                Return ResourceManager.GetString("RunQueryForSelectTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property RunQueryForUpdate() As String
            Get
                Return ResourceManager.GetString("RunQueryForUpdate", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property RunQueryForUpdateTempdb() As String
            Get
                Return ResourceManager.GetString("RunQueryForUpdateTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property SaveDataGridToDatabase() As String
            Get
                Return ResourceManager.GetString("SaveDataGridToDatabase", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property SaveDataGridToDatabaseTempdb() As String
            Get
                Return ResourceManager.GetString("SaveDataGridToDatabaseTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property SchemaName() As String
            Get
                Return ResourceManager.GetString("SchemaName", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property Schemas() As String
            Get
                Return ResourceManager.GetString("Schemas", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property SchemasTempdb() As String
            Get
                Return ResourceManager.GetString("SchemasTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property ServerProperties() As String
            Get
                Return ResourceManager.GetString("ServerProperties", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property SuggestionMaint() As String
            Get
                Return ResourceManager.GetString("SuggestionMaint", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property SuggestionMaintTempdb() As String
            Get
                Return ResourceManager.GetString("SuggestionMaintTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property SuggestionSelect() As String
            Get
                Return ResourceManager.GetString("SuggestionSelect", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property SuggestionSelectTempdb() As String
            Get
                Return ResourceManager.GetString("SuggestionSelectTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property TableProperties() As String
            Get
                Return ResourceManager.GetString("TableProperties", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property TrackExecutionEstimate() As String
            Get
                Return ResourceManager.GetString("TrackExecutionEstimate", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property TrackExecutionEstimateTempdb() As String
            Get
                Return ResourceManager.GetString("TrackExecutionEstimateTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property ValidateRepository() As String
            Get
                Return ResourceManager.GetString("ValidateRepository", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property ValidateRepositoryTempdb() As String
            Get
                Return ResourceManager.GetString("ValidateRepositoryTempdb", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property WordEndingSetup() As String
            Get
                Return ResourceManager.GetString("WordEndingSetup", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property WordEndingSetupTempdb() As String
            Get
                Return ResourceManager.GetString("WordEndingSetupTempdb", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
