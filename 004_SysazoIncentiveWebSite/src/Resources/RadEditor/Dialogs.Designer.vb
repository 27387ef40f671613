Namespace Resources.RadEditor
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Web.Application.StronglyTypedResourceProxyBuilder", "10.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class Dialogs
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Resources.RadEditor.Dialogs", Global.System.Reflection.Assembly.Load("App_GlobalResources"))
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
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property About_Copyright() As String
            Get
                Return ResourceManager.GetString("About_Copyright", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property About_Title() As String
            Get
                Return ResourceManager.GetString("About_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Add() As String
            Get
                Return ResourceManager.GetString("Common_Add", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_AddCustomTarget() As String
            Get
                Return ResourceManager.GetString("Common_AddCustomTarget", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_AllowedExtensions() As String
            Get
                Return ResourceManager.GetString("Common_AllowedExtensions", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_ApplyClass() As String
            Get
                Return ResourceManager.GetString("Common_ApplyClass", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Back() As String
            Get
                Return ResourceManager.GetString("Common_Back", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_BackgroundColor() As String
            Get
                Return ResourceManager.GetString("Common_BackgroundColor", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_BackgroundImage() As String
            Get
                Return ResourceManager.GetString("Common_BackgroundImage", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Black() As String
            Get
                Return ResourceManager.GetString("Common_Black", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Blue() As String
            Get
                Return ResourceManager.GetString("Common_Blue", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_BorderColor() As String
            Get
                Return ResourceManager.GetString("Common_BorderColor", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_BorderWidth() As String
            Get
                Return ResourceManager.GetString("Common_BorderWidth", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Bottom() As String
            Get
                Return ResourceManager.GetString("Common_Bottom", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_bytes() As String
            Get
                Return ResourceManager.GetString("Common_bytes", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Cancel() As String
            Get
                Return ResourceManager.GetString("Common_Cancel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_CellCss() As String
            Get
                Return ResourceManager.GetString("Common_CellCss", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_ClassID() As String
            Get
                Return ResourceManager.GetString("Common_ClassID", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_ClassIDText() As String
            Get
                Return ResourceManager.GetString("Common_ClassIDText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Clear() As String
            Get
                Return ResourceManager.GetString("Common_Clear", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_ClearClass() As String
            Get
                Return ResourceManager.GetString("Common_ClearClass", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Client_AlertFile() As String
            Get
                Return ResourceManager.GetString("Common_Client_AlertFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Close() As String
            Get
                Return ResourceManager.GetString("Common_Close", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_ConfirmDelete() As String
            Get
                Return ResourceManager.GetString("Common_ConfirmDelete", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_ConstrainProportions() As String
            Get
                Return ResourceManager.GetString("Common_ConstrainProportions", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_ControlButtons() As String
            Get
                Return ResourceManager.GetString("Common_ControlButtons", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Create() As String
            Get
                Return ResourceManager.GetString("Common_Create", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_CreateNewFolder() As String
            Get
                Return ResourceManager.GetString("Common_CreateNewFolder", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_CreateThumbnail() As String
            Get
                Return ResourceManager.GetString("Common_CreateThumbnail", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_CssClass() As String
            Get
                Return ResourceManager.GetString("Common_CssClass", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_CustomTargets() As String
            Get
                Return ResourceManager.GetString("Common_CustomTargets", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Decrease() As String
            Get
                Return ResourceManager.GetString("Common_Decrease", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Delete() As String
            Get
                Return ResourceManager.GetString("Common_Delete", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_DimensionUnit() As String
            Get
                Return ResourceManager.GetString("Common_DimensionUnit", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_FileExists() As String
            Get
                Return ResourceManager.GetString("Common_FileExists", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Forward() As String
            Get
                Return ResourceManager.GetString("Common_Forward", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Green() As String
            Get
                Return ResourceManager.GetString("Common_Green", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_GridPagerText() As String
            Get
                Return ResourceManager.GetString("Common_GridPagerText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_GridSortedAscToolTip() As String
            Get
                Return ResourceManager.GetString("Common_GridSortedAscToolTip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_GridSortedDescToolTip() As String
            Get
                Return ResourceManager.GetString("Common_GridSortedDescToolTip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_GridSortToolTip() As String
            Get
                Return ResourceManager.GetString("Common_GridSortToolTip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Height() As String
            Get
                Return ResourceManager.GetString("Common_Height", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Id() As String
            Get
                Return ResourceManager.GetString("Common_Id", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_ImageAltText() As String
            Get
                Return ResourceManager.GetString("Common_ImageAltText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_ImageEditor() As String
            Get
                Return ResourceManager.GetString("Common_ImageEditor", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_ImageFieldSet() As String
            Get
                Return ResourceManager.GetString("Common_ImageFieldSet", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Increase() As String
            Get
                Return ResourceManager.GetString("Common_Increase", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Insert() As String
            Get
                Return ResourceManager.GetString("Common_Insert", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_InvalidCharactersInPath() As String
            Get
                Return ResourceManager.GetString("Common_InvalidCharactersInPath", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_InvalidFileExtension() As String
            Get
                Return ResourceManager.GetString("Common_InvalidFileExtension", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_InvalidFileSize() As String
            Get
                Return ResourceManager.GetString("Common_InvalidFileSize", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Kilobytes() As String
            Get
                Return ResourceManager.GetString("Common_Kilobytes", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Left() As String
            Get
                Return ResourceManager.GetString("Common_Left", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_LookIn() As String
            Get
                Return ResourceManager.GetString("Common_LookIn", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Margin() As String
            Get
                Return ResourceManager.GetString("Common_Margin", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_MaxFileSize() As String
            Get
                Return ResourceManager.GetString("Common_MaxFileSize", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Megabytes() As String
            Get
                Return ResourceManager.GetString("Common_Megabytes", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_MessageCannotWriteToFolder() As String
            Get
                Return ResourceManager.GetString("Common_MessageCannotWriteToFolder", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_MessageNoValidDimensions() As String
            Get
                Return ResourceManager.GetString("Common_MessageNoValidDimensions", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_MessageSourceNotLocal() As String
            Get
                Return ResourceManager.GetString("Common_MessageSourceNotLocal", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Middle() As String
            Get
                Return ResourceManager.GetString("Common_Middle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_NameExists() As String
            Get
                Return ResourceManager.GetString("Common_NameExists", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_NewFolder() As String
            Get
                Return ResourceManager.GetString("Common_NewFolder", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_NewImageName() As String
            Get
                Return ResourceManager.GetString("Common_NewImageName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_No() As String
            Get
                Return ResourceManager.GetString("Common_No", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_NoColor() As String
            Get
                Return ResourceManager.GetString("Common_NoColor", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_None() As String
            Get
                Return ResourceManager.GetString("Common_None", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_NoPermissionsToCreateFolder() As String
            Get
                Return ResourceManager.GetString("Common_NoPermissionsToCreateFolder", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_NoPermissionsToDeleteFile() As String
            Get
                Return ResourceManager.GetString("Common_NoPermissionsToDeleteFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_NoPermissionsToDeleteFolder() As String
            Get
                Return ResourceManager.GetString("Common_NoPermissionsToDeleteFolder", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_NoUploadedFile() As String
            Get
                Return ResourceManager.GetString("Common_NoUploadedFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_OK() As String
            Get
                Return ResourceManager.GetString("Common_OK", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Open() As String
            Get
                Return ResourceManager.GetString("Common_Open", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Orange() As String
            Get
                Return ResourceManager.GetString("Common_Orange", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_OverwriteExisting() As String
            Get
                Return ResourceManager.GetString("Common_OverwriteExisting", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Paste() As String
            Get
                Return ResourceManager.GetString("Common_Paste", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Percent() As String
            Get
                Return ResourceManager.GetString("Common_Percent", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Pixel() As String
            Get
                Return ResourceManager.GetString("Common_Pixel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_PresetTargets() As String
            Get
                Return ResourceManager.GetString("Common_PresetTargets", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Preview() As String
            Get
                Return ResourceManager.GetString("Common_Preview", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Properties() As String
            Get
                Return ResourceManager.GetString("Common_Properties", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_PropertiesPanel() As String
            Get
                Return ResourceManager.GetString("Common_PropertiesPanel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Red() As String
            Get
                Return ResourceManager.GetString("Common_Red", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Refresh() As String
            Get
                Return ResourceManager.GetString("Common_Refresh", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Remove() As String
            Get
                Return ResourceManager.GetString("Common_Remove", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Rename() As String
            Get
                Return ResourceManager.GetString("Common_Rename", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Right() As String
            Get
                Return ResourceManager.GetString("Common_Right", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Select() As String
            Get
                Return ResourceManager.GetString("Common_Select", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_SelectFile() As String
            Get
                Return ResourceManager.GetString("Common_SelectFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_SortByExt() As String
            Get
                Return ResourceManager.GetString("Common_SortByExt", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_SortByExtTitle() As String
            Get
                Return ResourceManager.GetString("Common_SortByExtTitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_SortByFilename() As String
            Get
                Return ResourceManager.GetString("Common_SortByFilename", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_SortByFilenameTitle() As String
            Get
                Return ResourceManager.GetString("Common_SortByFilenameTitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_SortBySize() As String
            Get
                Return ResourceManager.GetString("Common_SortBySize", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_SortBySizeTitle() As String
            Get
                Return ResourceManager.GetString("Common_SortBySizeTitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_StyleBuilder() As String
            Get
                Return ResourceManager.GetString("Common_StyleBuilder", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_TableCss() As String
            Get
                Return ResourceManager.GetString("Common_TableCss", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Target() As String
            Get
                Return ResourceManager.GetString("Common_Target", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_TargetBlank() As String
            Get
                Return ResourceManager.GetString("Common_TargetBlank", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_TargetMedia() As String
            Get
                Return ResourceManager.GetString("Common_TargetMedia", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_TargetParent() As String
            Get
                Return ResourceManager.GetString("Common_TargetParent", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_TargetSearch() As String
            Get
                Return ResourceManager.GetString("Common_TargetSearch", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_TargetSelf() As String
            Get
                Return ResourceManager.GetString("Common_TargetSelf", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_TargetTop() As String
            Get
                Return ResourceManager.GetString("Common_TargetTop", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Top() As String
            Get
                Return ResourceManager.GetString("Common_Top", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Up() As String
            Get
                Return ResourceManager.GetString("Common_Up", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Upload() As String
            Get
                Return ResourceManager.GetString("Common_Upload", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_UploadFile() As String
            Get
                Return ResourceManager.GetString("Common_UploadFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Uploading() As String
            Get
                Return ResourceManager.GetString("Common_Uploading", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Url() As String
            Get
                Return ResourceManager.GetString("Common_Url", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_UseControlVMessage() As String
            Get
                Return ResourceManager.GetString("Common_UseControlVMessage", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_White() As String
            Get
                Return ResourceManager.GetString("Common_White", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Width() As String
            Get
                Return ResourceManager.GetString("Common_Width", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Yellow() As String
            Get
                Return ResourceManager.GetString("Common_Yellow", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Common_Yes() As String
            Get
                Return ResourceManager.GetString("Common_Yes", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DocumentManager_DocumentPropertiesLegend() As String
            Get
                Return ResourceManager.GetString("DocumentManager_DocumentPropertiesLegend", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DocumentManager_Title() As String
            Get
                Return ResourceManager.GetString("DocumentManager_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DocumentManager_Tooltip() As String
            Get
                Return ResourceManager.GetString("DocumentManager_Tooltip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FindAndReplace_AllReplaced() As String
            Get
                Return ResourceManager.GetString("FindAndReplace_AllReplaced", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FindAndReplace_CaseSensitive() As String
            Get
                Return ResourceManager.GetString("FindAndReplace_CaseSensitive", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FindAndReplace_Down() As String
            Get
                Return ResourceManager.GetString("FindAndReplace_Down", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FindAndReplace_EntireText() As String
            Get
                Return ResourceManager.GetString("FindAndReplace_EntireText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FindAndReplace_Find() As String
            Get
                Return ResourceManager.GetString("FindAndReplace_Find", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FindAndReplace_FindNext() As String
            Get
                Return ResourceManager.GetString("FindAndReplace_FindNext", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FindAndReplace_MatchCase() As String
            Get
                Return ResourceManager.GetString("FindAndReplace_MatchCase", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FindAndReplace_MatchWholeWords() As String
            Get
                Return ResourceManager.GetString("FindAndReplace_MatchWholeWords", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FindAndReplace_NotFound() As String
            Get
                Return ResourceManager.GetString("FindAndReplace_NotFound", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FindAndReplace_NotSupported() As String
            Get
                Return ResourceManager.GetString("FindAndReplace_NotSupported", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FindAndReplace_Replace() As String
            Get
                Return ResourceManager.GetString("FindAndReplace_Replace", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FindAndReplace_ReplaceAll() As String
            Get
                Return ResourceManager.GetString("FindAndReplace_ReplaceAll", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FindAndReplace_ReplaceWith() As String
            Get
                Return ResourceManager.GetString("FindAndReplace_ReplaceWith", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FindAndReplace_Search() As String
            Get
                Return ResourceManager.GetString("FindAndReplace_Search", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FindAndReplace_SearchDirection() As String
            Get
                Return ResourceManager.GetString("FindAndReplace_SearchDirection", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FindAndReplace_SearchIn() As String
            Get
                Return ResourceManager.GetString("FindAndReplace_SearchIn", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FindAndReplace_SearchOptions() As String
            Get
                Return ResourceManager.GetString("FindAndReplace_SearchOptions", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FindAndReplace_SearchText() As String
            Get
                Return ResourceManager.GetString("FindAndReplace_SearchText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FindAndReplace_Selection() As String
            Get
                Return ResourceManager.GetString("FindAndReplace_Selection", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FindAndReplace_Title() As String
            Get
                Return ResourceManager.GetString("FindAndReplace_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_AlertClassID() As String
            Get
                Return ResourceManager.GetString("FlashManager_AlertClassID", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_AlertWidthHeight() As String
            Get
                Return ResourceManager.GetString("FlashManager_AlertWidthHeight", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_Baseline() As String
            Get
                Return ResourceManager.GetString("FlashManager_Baseline", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_CenterBottom() As String
            Get
                Return ResourceManager.GetString("FlashManager_CenterBottom", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_CenterCenter() As String
            Get
                Return ResourceManager.GetString("FlashManager_CenterCenter", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_CenterTop() As String
            Get
                Return ResourceManager.GetString("FlashManager_CenterTop", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_Custom() As String
            Get
                Return ResourceManager.GetString("FlashManager_Custom", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_FlashAlign() As String
            Get
                Return ResourceManager.GetString("FlashManager_FlashAlign", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_FlashMenu() As String
            Get
                Return ResourceManager.GetString("FlashManager_FlashMenu", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_FlashPropertiesLegend() As String
            Get
                Return ResourceManager.GetString("FlashManager_FlashPropertiesLegend", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_High() As String
            Get
                Return ResourceManager.GetString("FlashManager_High", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_HtmlAlign() As String
            Get
                Return ResourceManager.GetString("FlashManager_HtmlAlign", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_Left() As String
            Get
                Return ResourceManager.GetString("FlashManager_Left", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_LeftBottom() As String
            Get
                Return ResourceManager.GetString("FlashManager_LeftBottom", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_LeftCenter() As String
            Get
                Return ResourceManager.GetString("FlashManager_LeftCenter", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_LeftTop() As String
            Get
                Return ResourceManager.GetString("FlashManager_LeftTop", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_Loop() As String
            Get
                Return ResourceManager.GetString("FlashManager_Loop", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_Low() As String
            Get
                Return ResourceManager.GetString("FlashManager_Low", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_Medium() As String
            Get
                Return ResourceManager.GetString("FlashManager_Medium", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_Middle() As String
            Get
                Return ResourceManager.GetString("FlashManager_Middle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_Play() As String
            Get
                Return ResourceManager.GetString("FlashManager_Play", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_Quality() As String
            Get
                Return ResourceManager.GetString("FlashManager_Quality", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_Right() As String
            Get
                Return ResourceManager.GetString("FlashManager_Right", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_RightBottom() As String
            Get
                Return ResourceManager.GetString("FlashManager_RightBottom", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_RightCenter() As String
            Get
                Return ResourceManager.GetString("FlashManager_RightCenter", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_RightTop() As String
            Get
                Return ResourceManager.GetString("FlashManager_RightTop", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_TextTop() As String
            Get
                Return ResourceManager.GetString("FlashManager_TextTop", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_Title() As String
            Get
                Return ResourceManager.GetString("FlashManager_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_Top() As String
            Get
                Return ResourceManager.GetString("FlashManager_Top", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FlashManager_Transparent() As String
            Get
                Return ResourceManager.GetString("FlashManager_Transparent", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FormatCodeBlock_DisplayLineNumbers() As String
            Get
                Return ResourceManager.GetString("FormatCodeBlock_DisplayLineNumbers", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FormatCodeBlock_LanguageCS() As String
            Get
                Return ResourceManager.GetString("FormatCodeBlock_LanguageCS", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FormatCodeBlock_LanguageCss() As String
            Get
                Return ResourceManager.GetString("FormatCodeBlock_LanguageCss", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FormatCodeBlock_LanguageDelphi() As String
            Get
                Return ResourceManager.GetString("FormatCodeBlock_LanguageDelphi", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FormatCodeBlock_LanguageJavascript() As String
            Get
                Return ResourceManager.GetString("FormatCodeBlock_LanguageJavascript", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FormatCodeBlock_LanguagePhp() As String
            Get
                Return ResourceManager.GetString("FormatCodeBlock_LanguagePhp", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FormatCodeBlock_LanguagePython() As String
            Get
                Return ResourceManager.GetString("FormatCodeBlock_LanguagePython", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FormatCodeBlock_LanguageSQL() As String
            Get
                Return ResourceManager.GetString("FormatCodeBlock_LanguageSQL", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FormatCodeBlock_LanguageVB() As String
            Get
                Return ResourceManager.GetString("FormatCodeBlock_LanguageVB", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FormatCodeBlock_LanguageXml() As String
            Get
                Return ResourceManager.GetString("FormatCodeBlock_LanguageXml", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FormatCodeBlock_MaxSnippetHeight() As String
            Get
                Return ResourceManager.GetString("FormatCodeBlock_MaxSnippetHeight", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FormatCodeBlock_MaxSnippetWidth() As String
            Get
                Return ResourceManager.GetString("FormatCodeBlock_MaxSnippetWidth", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FormatCodeBlock_PasteSourceCode() As String
            Get
                Return ResourceManager.GetString("FormatCodeBlock_PasteSourceCode", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FormatCodeBlock_SelectLanguage() As String
            Get
                Return ResourceManager.GetString("FormatCodeBlock_SelectLanguage", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageEditor_Crop() As String
            Get
                Return ResourceManager.GetString("ImageEditor_Crop", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageEditor_DisableCrop() As String
            Get
                Return ResourceManager.GetString("ImageEditor_DisableCrop", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageEditor_EnableCrop() As String
            Get
                Return ResourceManager.GetString("ImageEditor_EnableCrop", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageEditor_Flip() As String
            Get
                Return ResourceManager.GetString("ImageEditor_Flip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageEditor_FlipBoth() As String
            Get
                Return ResourceManager.GetString("ImageEditor_FlipBoth", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageEditor_FlipHorizontal() As String
            Get
                Return ResourceManager.GetString("ImageEditor_FlipHorizontal", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageEditor_FlipVertical() As String
            Get
                Return ResourceManager.GetString("ImageEditor_FlipVertical", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageEditor_Opacity() As String
            Get
                Return ResourceManager.GetString("ImageEditor_Opacity", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageEditor_Resize() As String
            Get
                Return ResourceManager.GetString("ImageEditor_Resize", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageEditor_RestoreImage() As String
            Get
                Return ResourceManager.GetString("ImageEditor_RestoreImage", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageEditor_Rotate() As String
            Get
                Return ResourceManager.GetString("ImageEditor_Rotate", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageEditor_Save() As String
            Get
                Return ResourceManager.GetString("ImageEditor_Save", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageEditor_SaveAs() As String
            Get
                Return ResourceManager.GetString("ImageEditor_SaveAs", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageManager_ActualSize() As String
            Get
                Return ResourceManager.GetString("ImageManager_ActualSize", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageManager_AlertDimensions() As String
            Get
                Return ResourceManager.GetString("ImageManager_AlertDimensions", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageManager_AlertHeight() As String
            Get
                Return ResourceManager.GetString("ImageManager_AlertHeight", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageManager_AlertWidth() As String
            Get
                Return ResourceManager.GetString("ImageManager_AlertWidth", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageManager_BestFit() As String
            Get
                Return ResourceManager.GetString("ImageManager_BestFit", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageManager_Title() As String
            Get
                Return ResourceManager.GetString("ImageManager_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageManager_ZoomIn() As String
            Get
                Return ResourceManager.GetString("ImageManager_ZoomIn", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageManager_ZoomOut() As String
            Get
                Return ResourceManager.GetString("ImageManager_ZoomOut", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageMap_AlertDeleteAllAreas() As String
            Get
                Return ResourceManager.GetString("ImageMap_AlertDeleteAllAreas", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageMap_AlertDeleteArea() As String
            Get
                Return ResourceManager.GetString("ImageMap_AlertDeleteArea", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageMap_AlertInvalidAreaProperties() As String
            Get
                Return ResourceManager.GetString("ImageMap_AlertInvalidAreaProperties", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageMap_AlertInvalidProperties() As String
            Get
                Return ResourceManager.GetString("ImageMap_AlertInvalidProperties", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageMap_AlertWrongAreaDimensions() As String
            Get
                Return ResourceManager.GetString("ImageMap_AlertWrongAreaDimensions", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageMap_AreaFieldSet() As String
            Get
                Return ResourceManager.GetString("ImageMap_AreaFieldSet", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageMap_ChooseImage() As String
            Get
                Return ResourceManager.GetString("ImageMap_ChooseImage", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageMap_Circle() As String
            Get
                Return ResourceManager.GetString("ImageMap_Circle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageMap_Comment() As String
            Get
                Return ResourceManager.GetString("ImageMap_Comment", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageMap_DefineAreaPropertiesLegend() As String
            Get
                Return ResourceManager.GetString("ImageMap_DefineAreaPropertiesLegend", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageMap_HowToAdd() As String
            Get
                Return ResourceManager.GetString("ImageMap_HowToAdd", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageMap_ImageSrc() As String
            Get
                Return ResourceManager.GetString("ImageMap_ImageSrc", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageMap_NewArea() As String
            Get
                Return ResourceManager.GetString("ImageMap_NewArea", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageMap_Polygon() As String
            Get
                Return ResourceManager.GetString("ImageMap_Polygon", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageMap_Rectangle() As String
            Get
                Return ResourceManager.GetString("ImageMap_Rectangle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageMap_RemoveAllAreas() As String
            Get
                Return ResourceManager.GetString("ImageMap_RemoveAllAreas", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageMap_RemoveArea() As String
            Get
                Return ResourceManager.GetString("ImageMap_RemoveArea", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageMap_SelectAreaShape() As String
            Get
                Return ResourceManager.GetString("ImageMap_SelectAreaShape", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageMap_SelectImage() As String
            Get
                Return ResourceManager.GetString("ImageMap_SelectImage", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageMap_ShapeAlt() As String
            Get
                Return ResourceManager.GetString("ImageMap_ShapeAlt", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImageMap_UpdateArea() As String
            Get
                Return ResourceManager.GetString("ImageMap_UpdateArea", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkManager_AnchorTab() As String
            Get
                Return ResourceManager.GetString("LinkManager_AnchorTab", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkManager_EmailTab() As String
            Get
                Return ResourceManager.GetString("LinkManager_EmailTab", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkManager_ExistingAnchor() As String
            Get
                Return ResourceManager.GetString("LinkManager_ExistingAnchor", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkManager_HyperlinkTab() As String
            Get
                Return ResourceManager.GetString("LinkManager_HyperlinkTab", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkManager_LinkAddress() As String
            Get
                Return ResourceManager.GetString("LinkManager_LinkAddress", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkManager_LinkName() As String
            Get
                Return ResourceManager.GetString("LinkManager_LinkName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkManager_LinkSubject() As String
            Get
                Return ResourceManager.GetString("LinkManager_LinkSubject", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkManager_LinkTarget() As String
            Get
                Return ResourceManager.GetString("LinkManager_LinkTarget", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkManager_LinkText() As String
            Get
                Return ResourceManager.GetString("LinkManager_LinkText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkManager_LinkTooltip() As String
            Get
                Return ResourceManager.GetString("LinkManager_LinkTooltip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkManager_LinkType() As String
            Get
                Return ResourceManager.GetString("LinkManager_LinkType", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkManager_LinkUrl() As String
            Get
                Return ResourceManager.GetString("LinkManager_LinkUrl", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkManager_Other() As String
            Get
                Return ResourceManager.GetString("LinkManager_Other", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LinkManager_Title() As String
            Get
                Return ResourceManager.GetString("LinkManager_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_AlertValue() As String
            Get
                Return ResourceManager.GetString("MediaManager_AlertValue", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_AlertWidthHeight() As String
            Get
                Return ResourceManager.GetString("MediaManager_AlertWidthHeight", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Align() As String
            Get
                Return ResourceManager.GetString("MediaManager_Align", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_AllowChangeDisplaySize() As String
            Get
                Return ResourceManager.GetString("MediaManager_AllowChangeDisplaySize", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_AllowScan() As String
            Get
                Return ResourceManager.GetString("MediaManager_AllowScan", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_AnimationAtStart() As String
            Get
                Return ResourceManager.GetString("MediaManager_AnimationAtStart", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Arrowhourglass() As String
            Get
                Return ResourceManager.GetString("MediaManager_Arrowhourglass", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_AudioStream() As String
            Get
                Return ResourceManager.GetString("MediaManager_AudioStream", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_AutoRewind() As String
            Get
                Return ResourceManager.GetString("MediaManager_AutoRewind", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_AutoSize() As String
            Get
                Return ResourceManager.GetString("MediaManager_AutoSize", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_AutoStart() As String
            Get
                Return ResourceManager.GetString("MediaManager_AutoStart", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Balance() As String
            Get
                Return ResourceManager.GetString("MediaManager_Balance", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Baseline() As String
            Get
                Return ResourceManager.GetString("MediaManager_Baseline", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Bottom() As String
            Get
                Return ResourceManager.GetString("MediaManager_Bottom", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Caption2() As String
            Get
                Return ResourceManager.GetString("MediaManager_Caption2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_CCActive() As String
            Get
                Return ResourceManager.GetString("MediaManager_CCActive", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_ClickToPlay() As String
            Get
                Return ResourceManager.GetString("MediaManager_ClickToPlay", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_ColorKey() As String
            Get
                Return ResourceManager.GetString("MediaManager_ColorKey", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Crosshair() As String
            Get
                Return ResourceManager.GetString("MediaManager_Crosshair", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_CurrentAngle() As String
            Get
                Return ResourceManager.GetString("MediaManager_CurrentAngle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_CurrentAudioStream() As String
            Get
                Return ResourceManager.GetString("MediaManager_CurrentAudioStream", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_CurrentCCService() As String
            Get
                Return ResourceManager.GetString("MediaManager_CurrentCCService", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_CurrentMarker() As String
            Get
                Return ResourceManager.GetString("MediaManager_CurrentMarker", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_CurrentPosition() As String
            Get
                Return ResourceManager.GetString("MediaManager_CurrentPosition", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_CurrentSubpictureStream() As String
            Get
                Return ResourceManager.GetString("MediaManager_CurrentSubpictureStream", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_CursorType() As String
            Get
                Return ResourceManager.GetString("MediaManager_CursorType", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Custom() As String
            Get
                Return ResourceManager.GetString("MediaManager_Custom", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Customh() As String
            Get
                Return ResourceManager.GetString("MediaManager_Customh", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_DefaultCaption1() As String
            Get
                Return ResourceManager.GetString("MediaManager_DefaultCaption1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_DefaultFrame() As String
            Get
                Return ResourceManager.GetString("MediaManager_DefaultFrame", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Description() As String
            Get
                Return ResourceManager.GetString("MediaManager_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_DesignTime() As String
            Get
                Return ResourceManager.GetString("MediaManager_DesignTime", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_DisplayBackColor() As String
            Get
                Return ResourceManager.GetString("MediaManager_DisplayBackColor", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_DisplayForeColor() As String
            Get
                Return ResourceManager.GetString("MediaManager_DisplayForeColor", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_DisplayMode() As String
            Get
                Return ResourceManager.GetString("MediaManager_DisplayMode", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_DisplaySize() As String
            Get
                Return ResourceManager.GetString("MediaManager_DisplaySize", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_DoublepointedNESW() As String
            Get
                Return ResourceManager.GetString("MediaManager_DoublepointedNESW", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_DoublepointedNS() As String
            Get
                Return ResourceManager.GetString("MediaManager_DoublepointedNS", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_DoublepointedNWSE() As String
            Get
                Return ResourceManager.GetString("MediaManager_DoublepointedNWSE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_DoublepointedWE() As String
            Get
                Return ResourceManager.GetString("MediaManager_DoublepointedWE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_DoubleSourceImage() As String
            Get
                Return ResourceManager.GetString("MediaManager_DoubleSourceImage", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_EnableContextMenu() As String
            Get
                Return ResourceManager.GetString("MediaManager_EnableContextMenu", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Enabled() As String
            Get
                Return ResourceManager.GetString("MediaManager_Enabled", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_EnableFullScreenControls() As String
            Get
                Return ResourceManager.GetString("MediaManager_EnableFullScreenControls", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_EnablePositionControls() As String
            Get
                Return ResourceManager.GetString("MediaManager_EnablePositionControls", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_EnableTracker() As String
            Get
                Return ResourceManager.GetString("MediaManager_EnableTracker", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_EntireScreen() As String
            Get
                Return ResourceManager.GetString("MediaManager_EntireScreen", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_ExtendedDataServices() As String
            Get
                Return ResourceManager.GetString("MediaManager_ExtendedDataServices", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Fourpointedarrow() As String
            Get
                Return ResourceManager.GetString("MediaManager_Fourpointedarrow", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_HalfScreen() As String
            Get
                Return ResourceManager.GetString("MediaManager_HalfScreen", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_HalfSourceImage() As String
            Get
                Return ResourceManager.GetString("MediaManager_HalfSourceImage", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Handpointing() As String
            Get
                Return ResourceManager.GetString("MediaManager_Handpointing", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Hidden() As String
            Get
                Return ResourceManager.GetString("MediaManager_Hidden", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Hourglass() As String
            Get
                Return ResourceManager.GetString("MediaManager_Hourglass", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_InvokeURLs() As String
            Get
                Return ResourceManager.GetString("MediaManager_InvokeURLs", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Language() As String
            Get
                Return ResourceManager.GetString("MediaManager_Language", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_MediaPropertiesLegend() As String
            Get
                Return ResourceManager.GetString("MediaManager_MediaPropertiesLegend", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Middle() As String
            Get
                Return ResourceManager.GetString("MediaManager_Middle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Mute() As String
            Get
                Return ResourceManager.GetString("MediaManager_Mute", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_NA() As String
            Get
                Return ResourceManager.GetString("MediaManager_NA", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_None() As String
            Get
                Return ResourceManager.GetString("MediaManager_None", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Nosubpicturestream() As String
            Get
                Return ResourceManager.GetString("MediaManager_Nosubpicturestream", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_PlayCount() As String
            Get
                Return ResourceManager.GetString("MediaManager_PlayCount", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_PreviewMode() As String
            Get
                Return ResourceManager.GetString("MediaManager_PreviewMode", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_QuarterScreen() As String
            Get
                Return ResourceManager.GetString("MediaManager_QuarterScreen", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Rate() As String
            Get
                Return ResourceManager.GetString("MediaManager_Rate", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Right() As String
            Get
                Return ResourceManager.GetString("MediaManager_Right", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Samesize() As String
            Get
                Return ResourceManager.GetString("MediaManager_Samesize", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_SelectionEnd() As String
            Get
                Return ResourceManager.GetString("MediaManager_SelectionEnd", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_SelectionStart() As String
            Get
                Return ResourceManager.GetString("MediaManager_SelectionStart", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_SelectProperty() As String
            Get
                Return ResourceManager.GetString("MediaManager_SelectProperty", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_SendErrorEvents() As String
            Get
                Return ResourceManager.GetString("MediaManager_SendErrorEvents", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_SendKeyboardEvents() As String
            Get
                Return ResourceManager.GetString("MediaManager_SendKeyboardEvents", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_SendMouseClickEvents() As String
            Get
                Return ResourceManager.GetString("MediaManager_SendMouseClickEvents", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_SendMouseMoveEvents() As String
            Get
                Return ResourceManager.GetString("MediaManager_SendMouseMoveEvents", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_SendOpenStateChangeEvents() As String
            Get
                Return ResourceManager.GetString("MediaManager_SendOpenStateChangeEvents", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_SendPlayStateChangeEvents() As String
            Get
                Return ResourceManager.GetString("MediaManager_SendPlayStateChangeEvents", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_SendWarningEvents() As String
            Get
                Return ResourceManager.GetString("MediaManager_SendWarningEvents", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_ShowAudioControls() As String
            Get
                Return ResourceManager.GetString("MediaManager_ShowAudioControls", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_ShowCaptioning() As String
            Get
                Return ResourceManager.GetString("MediaManager_ShowCaptioning", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_ShowControls() As String
            Get
                Return ResourceManager.GetString("MediaManager_ShowControls", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_ShowDisplay() As String
            Get
                Return ResourceManager.GetString("MediaManager_ShowDisplay", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_ShowGotoBar() As String
            Get
                Return ResourceManager.GetString("MediaManager_ShowGotoBar", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_ShowPositionControls() As String
            Get
                Return ResourceManager.GetString("MediaManager_ShowPositionControls", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_ShowStatusBar() As String
            Get
                Return ResourceManager.GetString("MediaManager_ShowStatusBar", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_ShowTracker() As String
            Get
                Return ResourceManager.GetString("MediaManager_ShowTracker", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_SixteenthScreen() As String
            Get
                Return ResourceManager.GetString("MediaManager_SixteenthScreen", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_SlashedCircle() As String
            Get
                Return ResourceManager.GetString("MediaManager_SlashedCircle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Standardarrow() As String
            Get
                Return ResourceManager.GetString("MediaManager_Standardarrow", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Streamisvalid() As String
            Get
                Return ResourceManager.GetString("MediaManager_Streamisvalid", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_SubpictureOn() As String
            Get
                Return ResourceManager.GetString("MediaManager_SubpictureOn", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Text1() As String
            Get
                Return ResourceManager.GetString("MediaManager_Text1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Text2() As String
            Get
                Return ResourceManager.GetString("MediaManager_Text2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_TextIbeam() As String
            Get
                Return ResourceManager.GetString("MediaManager_TextIbeam", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_TextTop() As String
            Get
                Return ResourceManager.GetString("MediaManager_TextTop", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Title() As String
            Get
                Return ResourceManager.GetString("MediaManager_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_TransparentAtStart() As String
            Get
                Return ResourceManager.GetString("MediaManager_TransparentAtStart", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_ValidateAudio() As String
            Get
                Return ResourceManager.GetString("MediaManager_ValidateAudio", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_ValidateLCID() As String
            Get
                Return ResourceManager.GetString("MediaManager_ValidateLCID", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_ValidateNumber() As String
            Get
                Return ResourceManager.GetString("MediaManager_ValidateNumber", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_ValidateNumber10() As String
            Get
                Return ResourceManager.GetString("MediaManager_ValidateNumber10", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_ValidateNumber10000() As String
            Get
                Return ResourceManager.GetString("MediaManager_ValidateNumber10000", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_ValidateNumberHex() As String
            Get
                Return ResourceManager.GetString("MediaManager_ValidateNumberHex", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Value() As String
            Get
                Return ResourceManager.GetString("MediaManager_Value", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Verticalarrow() As String
            Get
                Return ResourceManager.GetString("MediaManager_Verticalarrow", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_VideoBorder3D() As String
            Get
                Return ResourceManager.GetString("MediaManager_VideoBorder3D", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_VideoBorderColor() As String
            Get
                Return ResourceManager.GetString("MediaManager_VideoBorderColor", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_VideoBorderWidth() As String
            Get
                Return ResourceManager.GetString("MediaManager_VideoBorderWidth", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MediaManager_Volume() As String
            Get
                Return ResourceManager.GetString("MediaManager_Volume", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PageProperties_BackColor() As String
            Get
                Return ResourceManager.GetString("PageProperties_BackColor", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PageProperties_BaseLocation() As String
            Get
                Return ResourceManager.GetString("PageProperties_BaseLocation", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PageProperties_BodyAttributes() As String
            Get
                Return ResourceManager.GetString("PageProperties_BodyAttributes", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PageProperties_BottomMargin() As String
            Get
                Return ResourceManager.GetString("PageProperties_BottomMargin", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PageProperties_ClassName() As String
            Get
                Return ResourceManager.GetString("PageProperties_ClassName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PageProperties_Description() As String
            Get
                Return ResourceManager.GetString("PageProperties_Description", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PageProperties_Keywords() As String
            Get
                Return ResourceManager.GetString("PageProperties_Keywords", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PageProperties_LeftMargin() As String
            Get
                Return ResourceManager.GetString("PageProperties_LeftMargin", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PageProperties_PageAttributes() As String
            Get
                Return ResourceManager.GetString("PageProperties_PageAttributes", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PageProperties_PageTitle() As String
            Get
                Return ResourceManager.GetString("PageProperties_PageTitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PageProperties_RightMargin() As String
            Get
                Return ResourceManager.GetString("PageProperties_RightMargin", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PageProperties_TopMargin() As String
            Get
                Return ResourceManager.GetString("PageProperties_TopMargin", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReservedResource() As String
            Get
                Return ResourceManager.GetString("ReservedResource", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SetImageProperties_Constrain() As String
            Get
                Return ResourceManager.GetString("SetImageProperties_Constrain", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SetImageProperties_HorizontalSpacing() As String
            Get
                Return ResourceManager.GetString("SetImageProperties_HorizontalSpacing", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SetImageProperties_ImageAlignment() As String
            Get
                Return ResourceManager.GetString("SetImageProperties_ImageAlignment", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SetImageProperties_ImageSrc() As String
            Get
                Return ResourceManager.GetString("SetImageProperties_ImageSrc", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SetImageProperties_LongDescription() As String
            Get
                Return ResourceManager.GetString("SetImageProperties_LongDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SetImageProperties_Title() As String
            Get
                Return ResourceManager.GetString("SetImageProperties_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SetImageProperties_VerticalSpacing() As String
            Get
                Return ResourceManager.GetString("SetImageProperties_VerticalSpacing", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SilverlightManager_AutoUpgrade() As String
            Get
                Return ResourceManager.GetString("SilverlightManager_AutoUpgrade", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SilverlightManager_EnableHtmlAccess() As String
            Get
                Return ResourceManager.GetString("SilverlightManager_EnableHtmlAccess", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SilverlightManager_MinVersion() As String
            Get
                Return ResourceManager.GetString("SilverlightManager_MinVersion", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SilverlightManager_Windowless() As String
            Get
                Return ResourceManager.GetString("SilverlightManager_Windowless", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_AccessibilityOptions() As String
            Get
                Return ResourceManager.GetString("TableWizard_AccessibilityOptions", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_AddCustomColor() As String
            Get
                Return ResourceManager.GetString("TableWizard_AddCustomColor", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_AddHexColor() As String
            Get
                Return ResourceManager.GetString("TableWizard_AddHexColor", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Additional() As String
            Get
                Return ResourceManager.GetString("TableWizard_Additional", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Alignment() As String
            Get
                Return ResourceManager.GetString("TableWizard_Alignment", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_AllFourSides() As String
            Get
                Return ResourceManager.GetString("TableWizard_AllFourSides", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_AllRowsAndColomns() As String
            Get
                Return ResourceManager.GetString("TableWizard_AllRowsAndColomns", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_ApplySpecialFormatsTo() As String
            Get
                Return ResourceManager.GetString("TableWizard_ApplySpecialFormatsTo", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_AssociateCellsWithHeaders() As String
            Get
                Return ResourceManager.GetString("TableWizard_AssociateCellsWithHeaders", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Background() As String
            Get
                Return ResourceManager.GetString("TableWizard_Background", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Baseline() As String
            Get
                Return ResourceManager.GetString("TableWizard_Baseline", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Betweenall() As String
            Get
                Return ResourceManager.GetString("TableWizard_Betweenall", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_BetweenColumns() As String
            Get
                Return ResourceManager.GetString("TableWizard_BetweenColumns", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Betweengroup() As String
            Get
                Return ResourceManager.GetString("TableWizard_Betweengroup", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_BetweenRows() As String
            Get
                Return ResourceManager.GetString("TableWizard_BetweenRows", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Border() As String
            Get
                Return ResourceManager.GetString("TableWizard_Border", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Bottom() As String
            Get
                Return ResourceManager.GetString("TableWizard_Bottom", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_BottomSide() As String
            Get
                Return ResourceManager.GetString("TableWizard_BottomSide", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Caption() As String
            Get
                Return ResourceManager.GetString("TableWizard_Caption", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_CaptionAlign() As String
            Get
                Return ResourceManager.GetString("TableWizard_CaptionAlign", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_CellPadding() As String
            Get
                Return ResourceManager.GetString("TableWizard_CellPadding", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_CellSpacing() As String
            Get
                Return ResourceManager.GetString("TableWizard_CellSpacing", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Center() As String
            Get
                Return ResourceManager.GetString("TableWizard_Center", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Columns() As String
            Get
                Return ResourceManager.GetString("TableWizard_Columns", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_ColumnSettings() As String
            Get
                Return ResourceManager.GetString("TableWizard_ColumnSettings", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_ColumnSpan() As String
            Get
                Return ResourceManager.GetString("TableWizard_ColumnSpan", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Content() As String
            Get
                Return ResourceManager.GetString("TableWizard_Content", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_ContentAlignment() As String
            Get
                Return ResourceManager.GetString("TableWizard_ContentAlignment", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Custom() As String
            Get
                Return ResourceManager.GetString("TableWizard_Custom", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Customh() As String
            Get
                Return ResourceManager.GetString("TableWizard_Customh", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Dimensions() As String
            Get
                Return ResourceManager.GetString("TableWizard_Dimensions", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_FirstColumn() As String
            Get
                Return ResourceManager.GetString("TableWizard_FirstColumn", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Frame() As String
            Get
                Return ResourceManager.GetString("TableWizard_Frame", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_HeadingColumns() As String
            Get
                Return ResourceManager.GetString("TableWizard_HeadingColumns", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_HeadingRow() As String
            Get
                Return ResourceManager.GetString("TableWizard_HeadingRow", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_HeadingRows() As String
            Get
                Return ResourceManager.GetString("TableWizard_HeadingRows", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_HeadingsLabel() As String
            Get
                Return ResourceManager.GetString("TableWizard_HeadingsLabel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Horizontal() As String
            Get
                Return ResourceManager.GetString("TableWizard_Horizontal", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_InvalidCellHeight() As String
            Get
                Return ResourceManager.GetString("TableWizard_InvalidCellHeight", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_InvalidCellWidth() As String
            Get
                Return ResourceManager.GetString("TableWizard_InvalidCellWidth", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_InvalidTableHeight() As String
            Get
                Return ResourceManager.GetString("TableWizard_InvalidTableHeight", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_InvalidTableWidth() As String
            Get
                Return ResourceManager.GetString("TableWizard_InvalidTableWidth", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_LastColumn() As String
            Get
                Return ResourceManager.GetString("TableWizard_LastColumn", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_LastRow() As String
            Get
                Return ResourceManager.GetString("TableWizard_LastRow", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Layout() As String
            Get
                Return ResourceManager.GetString("TableWizard_Layout", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_LeftAndRightSide() As String
            Get
                Return ResourceManager.GetString("TableWizard_LeftAndRightSide", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_LeftSide() As String
            Get
                Return ResourceManager.GetString("TableWizard_LeftSide", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Middle() As String
            Get
                Return ResourceManager.GetString("TableWizard_Middle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_NoBorders() As String
            Get
                Return ResourceManager.GetString("TableWizard_NoBorders", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_NoCSSClassLayout() As String
            Get
                Return ResourceManager.GetString("TableWizard_NoCSSClassLayout", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_NoInteriorBorders() As String
            Get
                Return ResourceManager.GetString("TableWizard_NoInteriorBorders", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_NoTextWrapping() As String
            Get
                Return ResourceManager.GetString("TableWizard_NoTextWrapping", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_NoWrapping() As String
            Get
                Return ResourceManager.GetString("TableWizard_NoWrapping", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_OtherOptionsLabel() As String
            Get
                Return ResourceManager.GetString("TableWizard_OtherOptionsLabel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_PixelsOrPercents() As String
            Get
                Return ResourceManager.GetString("TableWizard_PixelsOrPercents", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_PromptColor() As String
            Get
                Return ResourceManager.GetString("TableWizard_PromptColor", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Right() As String
            Get
                Return ResourceManager.GetString("TableWizard_Right", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_RightSide() As String
            Get
                Return ResourceManager.GetString("TableWizard_RightSide", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Rows() As String
            Get
                Return ResourceManager.GetString("TableWizard_Rows", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_RowSettings() As String
            Get
                Return ResourceManager.GetString("TableWizard_RowSettings", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_RowSpan() As String
            Get
                Return ResourceManager.GetString("TableWizard_RowSpan", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_SelectAll() As String
            Get
                Return ResourceManager.GetString("TableWizard_SelectAll", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Size() As String
            Get
                Return ResourceManager.GetString("TableWizard_Size", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Summary() As String
            Get
                Return ResourceManager.GetString("TableWizard_Summary", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Tab1HeaderText() As String
            Get
                Return ResourceManager.GetString("TableWizard_Tab1HeaderText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Tab2HeaderText() As String
            Get
                Return ResourceManager.GetString("TableWizard_Tab2HeaderText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Tab3HeaderText() As String
            Get
                Return ResourceManager.GetString("TableWizard_Tab3HeaderText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Tab4HeaderText() As String
            Get
                Return ResourceManager.GetString("TableWizard_Tab4HeaderText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_TableBorderControlSizeOverflow() As String
            Get
                Return ResourceManager.GetString("TableWizard_TableBorderControlSizeOverflow", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_TableControls() As String
            Get
                Return ResourceManager.GetString("TableWizard_TableControls", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_TableDesignPreviewLabel() As String
            Get
                Return ResourceManager.GetString("TableWizard_TableDesignPreviewLabel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Title() As String
            Get
                Return ResourceManager.GetString("TableWizard_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_TopAndBottomSide() As String
            Get
                Return ResourceManager.GetString("TableWizard_TopAndBottomSide", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_TopSide() As String
            Get
                Return ResourceManager.GetString("TableWizard_TopSide", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_UseColor() As String
            Get
                Return ResourceManager.GetString("TableWizard_UseColor", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableWizard_Vertical() As String
            Get
                Return ResourceManager.GetString("TableWizard_Vertical", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
