Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("IxlaTra.Resources", GetType(Resources).Assembly)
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
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property
        
        Friend ReadOnly Property ConnectIcon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ConnectIcon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Connect_Pending() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Connect_Pending", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Connected() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Connected", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Disconnected() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Disconnected", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property DownloadIcon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DownloadIcon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property FolderOpen() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FolderOpen", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property HeaderIcon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("HeaderIcon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property LTSMemDump() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LTSMemDump", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property PrintPreviewIcon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PrintPreviewIcon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Printer() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Printer", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TREND_Icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TREND_Icon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TrendSplash1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TrendSplash1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property UploadIcon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("UploadIcon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property failX() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("failX", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property passCheck() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("passCheck", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property str_1__Select_files_to_copy_to_PC() As String
            Get
                Return ResourceManager.GetString("str_1__Select_files_to_copy_to_PC", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_1x16_Splitter() As String
            Get
                Return ResourceManager.GetString("str_1x16_Splitter", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_1x2_Splitter() As String
            Get
                Return ResourceManager.GetString("str_1x2_Splitter", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_1x32_Splitter() As String
            Get
                Return ResourceManager.GetString("str_1x32_Splitter", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_1x4_Splitter() As String
            Get
                Return ResourceManager.GetString("str_1x4_Splitter", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_1x64_Splitter() As String
            Get
                Return ResourceManager.GetString("str_1x64_Splitter", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_1x8_Splitter() As String
            Get
                Return ResourceManager.GetString("str_1x8_Splitter", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_2_Point() As String
            Get
                Return ResourceManager.GetString("str_2_Point", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_2_Point_Distance() As String
            Get
                Return ResourceManager.GetString("str_2_Point_Distance", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_2_Point_Loss() As String
            Get
                Return ResourceManager.GetString("str_2_Point_Loss", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_2__Point() As String
            Get
                Return ResourceManager.GetString("str_2__Point", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_2_point_Att() As String
            Get
                Return ResourceManager.GetString("str_2_point_Att", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_A_Distance() As String
            Get
                Return ResourceManager.GetString("str_A_Distance", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_A_Loss() As String
            Get
                Return ResourceManager.GetString("str_A_Loss", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_About() As String
            Get
                Return ResourceManager.GetString("str_About", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Add_Event() As String
            Get
                Return ResourceManager.GetString("str_Add_Event", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Additional_Information() As String
            Get
                Return ResourceManager.GetString("str_Additional_Information", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_All_traces_in_folder() As String
            Get
                Return ResourceManager.GetString("str_All_traces_in_folder", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_AnalysisMode() As String
            Get
                Return ResourceManager.GetString("str_AnalysisMode", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Are_you_sure_you_want_to_apply_this_header_info_to_all_files_in_same_directory() As String
            Get
                Return ResourceManager.GetString("str_Are_you_sure_you_want_to_apply_this_header_info_to_all_files_in_same_directory", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Are_you_sure_you_want_to_apply_this_header_to_all_selected_files() As String
            Get
                Return ResourceManager.GetString("str_Are_you_sure_you_want_to_apply_this_header_to_all_selected_files", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Averages() As String
            Get
                Return ResourceManager.GetString("str_Averages", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Avg_Splice() As String
            Get
                Return ResourceManager.GetString("str_Avg_Splice", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_B_Distance() As String
            Get
                Return ResourceManager.GetString("str_B_Distance", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_B_Loss() As String
            Get
                Return ResourceManager.GetString("str_B_Loss", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Bi__directional_Analysis() As String
            Get
                Return ResourceManager.GetString("str_Bi__directional_Analysis", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Cable_ID() As String
            Get
                Return ResourceManager.GetString("str_Cable_ID", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Cable_Type() As String
            Get
                Return ResourceManager.GetString("str_Cable_Type", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Calibration_Date() As String
            Get
                Return ResourceManager.GetString("str_Calibration_Date", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Cancellation_Pending___() As String
            Get
                Return ResourceManager.GetString("str_Cancellation_Pending___", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Certification() As String
            Get
                Return ResourceManager.GetString("str_Certification", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Channel() As String
            Get
                Return ResourceManager.GetString("str_Channel", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Clear_End() As String
            Get
                Return ResourceManager.GetString("str_Clear_End", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Clear_Launch() As String
            Get
                Return ResourceManager.GetString("str_Clear_Launch", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Clear_Receive() As String
            Get
                Return ResourceManager.GetString("str_Clear_Receive", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Clear_Report_Logo() As String
            Get
                Return ResourceManager.GetString("str_Clear_Report_Logo", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Click_Once() As String
            Get
                Return ResourceManager.GetString("str_Click_Once", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Click_and_Hold() As String
            Get
                Return ResourceManager.GetString("str_Click_and_Hold", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Click_to_manually_connect() As String
            Get
                Return ResourceManager.GetString("str_Click_to_manually_connect", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Comments() As String
            Get
                Return ResourceManager.GetString("str_Comments", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Company() As String
            Get
                Return ResourceManager.GetString("str_Company", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Company_Name() As String
            Get
                Return ResourceManager.GetString("str_Company_Name", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Complete() As String
            Get
                Return ResourceManager.GetString("str_Complete", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Confirm_mass_header_change() As String
            Get
                Return ResourceManager.GetString("str_Confirm_mass_header_change", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Connect_to_Instrument() As String
            Get
                Return ResourceManager.GetString("str_Connect_to_Instrument", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Connected() As String
            Get
                Return ResourceManager.GetString("str_Connected", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Connected_to_Instrument() As String
            Get
                Return ResourceManager.GetString("str_Connected_to_Instrument", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Connection_Failed() As String
            Get
                Return ResourceManager.GetString("str_Connection_Failed", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Connection_pending_authentication() As String
            Get
                Return ResourceManager.GetString("str_Connection_pending_authentication", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Connector() As String
            Get
                Return ResourceManager.GetString("str_Connector", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Connector_loss_must_be_less_than() As String
            Get
                Return ResourceManager.GetString("str_Connector_loss_must_be_less_than", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Continue() As String
            Get
                Return ResourceManager.GetString("str_Continue", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Could_not_delete_temporary_directory() As String
            Get
                Return ResourceManager.GetString("str_Could_not_delete_temporary_directory", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Could_not_find_file_specified() As String
            Get
                Return ResourceManager.GetString("str_Could_not_find_file_specified", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Could_not_find_the_simulator_files() As String
            Get
                Return ResourceManager.GetString("str_Could_not_find_the_simulator_files", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Cumulative_Loss() As String
            Get
                Return ResourceManager.GetString("str_Cumulative_Loss", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Currently_Downloading_() As String
            Get
                Return ResourceManager.GetString("str_Currently_Downloading_", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Cursor() As String
            Get
                Return ResourceManager.GetString("str_Cursor", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Customer() As String
            Get
                Return ResourceManager.GetString("str_Customer", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Data_Points() As String
            Get
                Return ResourceManager.GetString("str_Data_Points", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Detection_Thresholds() As String
            Get
                Return ResourceManager.GetString("str_Detection_Thresholds", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Disconnect_From_Instrument() As String
            Get
                Return ResourceManager.GetString("str_Disconnect_From_Instrument", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Disconnected() As String
            Get
                Return ResourceManager.GetString("str_Disconnected", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Distance_Measurements() As String
            Get
                Return ResourceManager.GetString("str_Distance_Measurements", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Download_Complete() As String
            Get
                Return ResourceManager.GetString("str_Download_Complete", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Download_Files() As String
            Get
                Return ResourceManager.GetString("str_Download_Files", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Downloading_file() As String
            Get
                Return ResourceManager.GetString("str_Downloading_file", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Downloading_scope_file() As String
            Get
                Return ResourceManager.GetString("str_Downloading_scope_file", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Downloading_trace() As String
            Get
                Return ResourceManager.GetString("str_Downloading_trace", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Edit() As String
            Get
                Return ResourceManager.GetString("str_Edit", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_End__Gain_() As String
            Get
                Return ResourceManager.GetString("str_End__Gain_", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_End__Reflection_() As String
            Get
                Return ResourceManager.GetString("str_End__Reflection_", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_End__Sat__Refl__() As String
            Get
                Return ResourceManager.GetString("str_End__Sat__Refl__", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_End__Splice_() As String
            Get
                Return ResourceManager.GetString("str_End__Splice_", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_End_of_Fiber_Detection_Threshold() As String
            Get
                Return ResourceManager.GetString("str_End_of_Fiber_Detection_Threshold", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_End_of_fiber_if_loss_greater_than() As String
            Get
                Return ResourceManager.GetString("str_End_of_fiber_if_loss_greater_than", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Enter_New_Index_of_Refraction_() As String
            Get
                Return ResourceManager.GetString("str_Enter_New_Index_of_Refraction_", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Enter_a_vertical_offset_to_apply_to_the_primary_trace() As String
            Get
                Return ResourceManager.GetString("str_Enter_a_vertical_offset_to_apply_to_the_primary_trace", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Enter_dB_Offset_Applied_to_Primary_Trace() As String
            Get
                Return ResourceManager.GetString("str_Enter_dB_Offset_Applied_to_Primary_Trace", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Error() As String
            Get
                Return ResourceManager.GetString("str_Error", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Error_reading_command_file() As String
            Get
                Return ResourceManager.GetString("str_Error_reading_command_file", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Errors_occurred_during_transfer__See_error_log() As String
            Get
                Return ResourceManager.GetString("str_Errors_occurred_during_transfer__See_error_log", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Event() As String
            Get
                Return ResourceManager.GetString("str_Event", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Event_Loss() As String
            Get
                Return ResourceManager.GetString("str_Event_Loss", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Event_Pass_Fail_Thresholds() As String
            Get
                Return ResourceManager.GetString("str_Event_Pass_Fail_Thresholds", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Exit() As String
            Get
                Return ResourceManager.GetString("str_Exit", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Export_CSV() As String
            Get
                Return ResourceManager.GetString("str_Export_CSV", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Fail() As String
            Get
                Return ResourceManager.GetString("str_Fail", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Fail_click_me() As String
            Get
                Return ResourceManager.GetString("str_Fail_click_me", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Failed_adding_event_an_event_already_exists_at_this_location() As String
            Get
                Return ResourceManager.GetString("str_Failed_adding_event_an_event_already_exists_at_this_location", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Failed_adding_event_system_message_follows() As String
            Get
                Return ResourceManager.GetString("str_Failed_adding_event_system_message_follows", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Failed_to_convert_scope_image_to_bitmap__System_message_follows_() As String
            Get
                Return ResourceManager.GetString("str_Failed_to_convert_scope_image_to_bitmap__System_message_follows_", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Failed_to_convert_trace_to_Telcordia_format() As String
            Get
                Return ResourceManager.GetString("str_Failed_to_convert_trace_to_Telcordia_format", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Features() As String
            Get
                Return ResourceManager.GetString("str_Features", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Fiber_ID() As String
            Get
                Return ResourceManager.GetString("str_Fiber_ID", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Fiber_Identification() As String
            Get
                Return ResourceManager.GetString("str_Fiber_Identification", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Fiber_Type() As String
            Get
                Return ResourceManager.GetString("str_Fiber_Type", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_File() As String
            Get
                Return ResourceManager.GetString("str_File", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_File_Transfer() As String
            Get
                Return ResourceManager.GetString("str_File_Transfer", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_File_not_found() As String
            Get
                Return ResourceManager.GetString("str_File_not_found", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_File_saved_to() As String
            Get
                Return ResourceManager.GetString("str_File_saved_to", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_File_transfer_failed__would_you_like_to_continue_the_download() As String
            Get
                Return ResourceManager.GetString("str_File_transfer_failed__would_you_like_to_continue_the_download", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Filename() As String
            Get
                Return ResourceManager.GetString("str_Filename", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Files() As String
            Get
                Return ResourceManager.GetString("str_Files", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Finished() As String
            Get
                Return ResourceManager.GetString("str_Finished", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Firmware_Upgrade() As String
            Get
                Return ResourceManager.GetString("str_Firmware_Upgrade", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Fix_errors_before_continuing() As String
            Get
                Return ResourceManager.GetString("str_Fix_errors_before_continuing", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Folder_Name() As String
            Get
                Return ResourceManager.GetString("str_Folder_Name", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_General_Identification() As String
            Get
                Return ResourceManager.GetString("str_General_Identification", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Graph_Cursor_Snap() As String
            Get
                Return ResourceManager.GetString("str_Graph_Cursor_Snap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Header_not_found() As String
            Get
                Return ResourceManager.GetString("str_Header_not_found", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Help() As String
            Get
                Return ResourceManager.GetString("str_Help", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_IOR_must_be_between_1_and_2() As String
            Get
                Return ResourceManager.GetString("str_IOR_must_be_between_1_and_2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Image_Files() As String
            Get
                Return ResourceManager.GetString("str_Image_Files", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Index_of_Refraction() As String
            Get
                Return ResourceManager.GetString("str_Index_of_Refraction", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Invalid_Entry_Detected() As String
            Get
                Return ResourceManager.GetString("str_Invalid_Entry_Detected", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Job_ID() As String
            Get
                Return ResourceManager.GetString("str_Job_ID", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Kilofeet() As String
            Get
                Return ResourceManager.GetString("str_Kilofeet", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Kilometers() As String
            Get
                Return ResourceManager.GetString("str_Kilometers", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_LSA_Splice() As String
            Get
                Return ResourceManager.GetString("str_LSA_Splice", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_LTS_Files() As String
            Get
                Return ResourceManager.GetString("str_LTS_Files", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Launch() As String
            Get
                Return ResourceManager.GetString("str_Launch", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_LinkLossFailExplantion_1_of_2() As String
            Get
                Return ResourceManager.GetString("str_LinkLossFailExplantion_1_of_2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_LinkLossFailExplantion_2_of_2() As String
            Get
                Return ResourceManager.GetString("str_LinkLossFailExplantion_2_of_2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Link_Pass_Fail_Thresholds() As String
            Get
                Return ResourceManager.GetString("str_Link_Pass_Fail_Thresholds", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Link_attenuation_must_be_less_than() As String
            Get
                Return ResourceManager.GetString("str_Link_attenuation_must_be_less_than", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Link_length_must_be_less_than() As String
            Get
                Return ResourceManager.GetString("str_Link_length_must_be_less_than", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Link_loss_must_be_less_than() As String
            Get
                Return ResourceManager.GetString("str_Link_loss_must_be_less_than", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Location_A() As String
            Get
                Return ResourceManager.GetString("str_Location_A", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Location_B() As String
            Get
                Return ResourceManager.GetString("str_Location_B", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Location_From() As String
            Get
                Return ResourceManager.GetString("str_Location_From", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Location_To() As String
            Get
                Return ResourceManager.GetString("str_Location_To", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Loss() As String
            Get
                Return ResourceManager.GetString("str_Loss", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_LossFailExplantion_1_of_3() As String
            Get
                Return ResourceManager.GetString("str_LossFailExplantion_1_of_3", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_LossFailExplantion_2_of_3() As String
            Get
                Return ResourceManager.GetString("str_LossFailExplantion_2_of_3", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_LossFailExplantion_3_of_3() As String
            Get
                Return ResourceManager.GetString("str_LossFailExplantion_3_of_3", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Loss_Measurements() As String
            Get
                Return ResourceManager.GetString("str_Loss_Measurements", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Loss_Mode() As String
            Get
                Return ResourceManager.GetString("str_Loss_Mode", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Macro_Bend_Analysis() As String
            Get
                Return ResourceManager.GetString("str_Macro_Bend_Analysis", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Macro_bends_found() As String
            Get
                Return ResourceManager.GetString("str_Macro_bends_found", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Macrobend() As String
            Get
                Return ResourceManager.GetString("str_Macrobend", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Manual_Limits() As String
            Get
                Return ResourceManager.GetString("str_Manual_Limits", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Maximum_Splice_Loss() As String
            Get
                Return ResourceManager.GetString("str_Maximum_Splice_Loss", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Miles() As String
            Get
                Return ResourceManager.GetString("str_Miles", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Model_Number() As String
            Get
                Return ResourceManager.GetString("str_Model_Number", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_More_than_one_file_selected___() As String
            Get
                Return ResourceManager.GetString("str_More_than_one_file_selected___", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Mouse_Wheel_Control() As String
            Get
                Return ResourceManager.GetString("str_Mouse_Wheel_Control", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Multi_Mode() As String
            Get
                Return ResourceManager.GetString("str_Multi_Mode", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Name() As String
            Get
                Return ResourceManager.GetString("str_Name", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_No_file_selected___() As String
            Get
                Return ResourceManager.GetString("str_No_file_selected___", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_No_macro_bends_found() As String
            Get
                Return ResourceManager.GetString("str_No_macro_bends_found", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_No_trace_loaded() As String
            Get
                Return ResourceManager.GetString("str_No_trace_loaded", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_No_traces_are_loaded_Please_load_the_two_traces_to_compare() As String
            Get
                Return ResourceManager.GetString("str_No_traces_are_loaded_Please_load_the_two_traces_to_compare", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_No_traces_are_loaded_Please_load_the_two_traces_to_compare__macro() As String
            Get
                Return ResourceManager.GetString("str_No_traces_are_loaded_Please_load_the_two_traces_to_compare__macro", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_No_traces_are_selected_in_the_file_list() As String
            Get
                Return ResourceManager.GetString("str_No_traces_are_selected_in_the_file_list", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_No_warnings_or_errors_so_far() As String
            Get
                Return ResourceManager.GetString("str_No_warnings_or_errors_so_far", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_ORLFailExplanation_1_of_2() As String
            Get
                Return ResourceManager.GetString("str_ORLFailExplanation_1_of_2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_ORLFailExplanation_2_of_2() As String
            Get
                Return ResourceManager.GetString("str_ORLFailExplanation_2_of_2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_OTDR_Certification_Report() As String
            Get
                Return ResourceManager.GetString("str_OTDR_Certification_Report", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_OTDR_Simulator() As String
            Get
                Return ResourceManager.GetString("str_OTDR_Simulator", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_One_macro_bend_found() As String
            Get
                Return ResourceManager.GetString("str_One_macro_bend_found", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Only_one_trace_is_loaded_Please_load_the_two_traces_to_compare() As String
            Get
                Return ResourceManager.GetString("str_Only_one_trace_is_loaded_Please_load_the_two_traces_to_compare", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Only_one_trace_is_loaded_Please_load_the_two_traces_to_compare__macro() As String
            Get
                Return ResourceManager.GetString("str_Only_one_trace_is_loaded_Please_load_the_two_traces_to_compare__macro", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Open_Folder() As String
            Get
                Return ResourceManager.GetString("str_Open_Folder", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Operator() As String
            Get
                Return ResourceManager.GetString("str_Operator", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_P__slash__F() As String
            Get
                Return ResourceManager.GetString("str_P__slash__F", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Page() As String
            Get
                Return ResourceManager.GetString("str_Page", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Pass() As String
            Get
                Return ResourceManager.GetString("str_Pass", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Pass_Fail() As String
            Get
                Return ResourceManager.GetString("str_Pass_Fail", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Pass__slash__Fail() As String
            Get
                Return ResourceManager.GetString("str_Pass__slash__Fail", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Please_delete_it_manually() As String
            Get
                Return ResourceManager.GetString("str_Please_delete_it_manually", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Please_disconnect_the_USB_cable_from_the_instrument_BEFORE_selecting_OK() As String
            Get
                Return ResourceManager.GetString("str_Please_disconnect_the_USB_cable_from_the_instrument_BEFORE_selecting_OK", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Please_enter_only_numbers_in_the_offset_field() As String
            Get
                Return ResourceManager.GetString("str_Please_enter_only_numbers_in_the_offset_field", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Please_manually_restart_the_instrument() As String
            Get
                Return ResourceManager.GetString("str_Please_manually_restart_the_instrument", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Please_select_an_event_type() As String
            Get
                Return ResourceManager.GetString("str_Please_select_an_event_type", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Please_wait__reading_data_from_instrument___() As String
            Get
                Return ResourceManager.GetString("str_Please_wait__reading_data_from_instrument___", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Power_Meter_Measurements() As String
            Get
                Return ResourceManager.GetString("str_Power_Meter_Measurements", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Primary_trace() As String
            Get
                Return ResourceManager.GetString("str_Primary_trace", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Print() As String
            Get
                Return ResourceManager.GetString("str_Print", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Print_Batch() As String
            Get
                Return ResourceManager.GetString("str_Print_Batch", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Print_Preview() As String
            Get
                Return ResourceManager.GetString("str_Print_Preview", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Print_Report() As String
            Get
                Return ResourceManager.GetString("str_Print_Report", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Printed_on() As String
            Get
                Return ResourceManager.GetString("str_Printed_on", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Pulse_Width() As String
            Get
                Return ResourceManager.GetString("str_Pulse_Width", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Range() As String
            Get
                Return ResourceManager.GetString("str_Range", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Receive() As String
            Get
                Return ResourceManager.GetString("str_Receive", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_ReflFailExplantion_1_of_3() As String
            Get
                Return ResourceManager.GetString("str_ReflFailExplantion_1_of_3", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_ReflFailExplantion_2_of_3() As String
            Get
                Return ResourceManager.GetString("str_ReflFailExplantion_2_of_3", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_ReflFailExplantion_3_of_3() As String
            Get
                Return ResourceManager.GetString("str_ReflFailExplantion_3_of_3", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Reflectance_must_be_less_than() As String
            Get
                Return ResourceManager.GetString("str_Reflectance_must_be_less_than", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Reflection_Loss_Threshold() As String
            Get
                Return ResourceManager.GetString("str_Reflection_Loss_Threshold", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Resolution() As String
            Get
                Return ResourceManager.GetString("str_Resolution", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Saturated_Reflection() As String
            Get
                Return ResourceManager.GetString("str_Saturated_Reflection", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Scope_File() As String
            Get
                Return ResourceManager.GetString("str_Scope_File", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Scope_file_could_not_be_saved_System_message_follows() As String
            Get
                Return ResourceManager.GetString("str_Scope_file_could_not_be_saved_System_message_follows", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Select_File_Directory() As String
            Get
                Return ResourceManager.GetString("str_Select_File_Directory", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Select_an_instrument_matched_zoom_level() As String
            Get
                Return ResourceManager.GetString("str_Select_an_instrument_matched_zoom_level", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Select_whether_to_display_measurements_in_kilometers_or_kilofeet() As String
            Get
                Return ResourceManager.GetString("str_Select_whether_to_display_measurements_in_kilometers_or_kilofeet", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Select_which_loss_measurement_mode_to_use() As String
            Get
                Return ResourceManager.GetString("str_Select_which_loss_measurement_mode_to_use", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Select_working_directory() As String
            Get
                Return ResourceManager.GetString("str_Select_working_directory", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Selected_traces() As String
            Get
                Return ResourceManager.GetString("str_Selected_traces", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Serial_Number() As String
            Get
                Return ResourceManager.GetString("str_Serial_Number", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Set_Index_of_Refraction() As String
            Get
                Return ResourceManager.GetString("str_Set_Index_of_Refraction", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Set_OTDR_File_Directory() As String
            Get
                Return ResourceManager.GetString("str_Set_OTDR_File_Directory", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Set_Report_Logo() As String
            Get
                Return ResourceManager.GetString("str_Set_Report_Logo", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Set_as_End() As String
            Get
                Return ResourceManager.GetString("str_Set_as_End", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Set_as_Launch_Fiber() As String
            Get
                Return ResourceManager.GetString("str_Set_as_Launch_Fiber", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Set_as_Receive_Fiber() As String
            Get
                Return ResourceManager.GetString("str_Set_as_Receive_Fiber", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Set_first_and_last_event_as_launch_slash_receive() As String
            Get
                Return ResourceManager.GetString("str_Set_first_and_last_event_as_launch_slash_receive", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Set_first_event_as_launch() As String
            Get
                Return ResourceManager.GetString("str_Set_first_event_as_launch", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Set_last_event_as_receive() As String
            Get
                Return ResourceManager.GetString("str_Set_last_event_as_receive", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Set_test_standard_dash_All_traces_in_folder() As String
            Get
                Return ResourceManager.GetString("str_Set_test_standard_dash_All_traces_in_folder", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Set_test_standard_dash_Primary_trace() As String
            Get
                Return ResourceManager.GetString("str_Set_test_standard_dash_Primary_trace", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Set_test_standard_dash_Selected_traces() As String
            Get
                Return ResourceManager.GetString("str_Set_test_standard_dash_Selected_traces", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Settings() As String
            Get
                Return ResourceManager.GetString("str_Settings", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Single_Mode() As String
            Get
                Return ResourceManager.GetString("str_Single_Mode", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Span() As String
            Get
                Return ResourceManager.GetString("str_Span", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Span_Length() As String
            Get
                Return ResourceManager.GetString("str_Span_Length", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Span_Loss() As String
            Get
                Return ResourceManager.GetString("str_Span_Loss", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Splice() As String
            Get
                Return ResourceManager.GetString("str_Splice", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Splice_Loss_Threshold() As String
            Get
                Return ResourceManager.GetString("str_Splice_Loss_Threshold", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Splice_loss_must_be_less_than() As String
            Get
                Return ResourceManager.GetString("str_Splice_loss_must_be_less_than", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Start_VI() As String
            Get
                Return ResourceManager.GetString("str_Start_VI", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Start_VI__Instrument_not_connected() As String
            Get
                Return ResourceManager.GetString("str_Start_VI__Instrument_not_connected", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Success() As String
            Get
                Return ResourceManager.GetString("str_Success", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Sys_ORL_must_be_greater_than() As String
            Get
                Return ResourceManager.GetString("str_Sys_ORL_must_be_greater_than", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_System_ORL() As String
            Get
                Return ResourceManager.GetString("str_System_ORL", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_System_message_follows() As String
            Get
                Return ResourceManager.GetString("str_System_message_follows", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_TestVersionWarning() As String
            Get
                Return ResourceManager.GetString("str_TestVersionWarning", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Test_Date() As String
            Get
                Return ResourceManager.GetString("str_Test_Date", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Test_Parameters() As String
            Get
                Return ResourceManager.GetString("str_Test_Parameters", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Test_Results() As String
            Get
                Return ResourceManager.GetString("str_Test_Results", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Test_Settings() As String
            Get
                Return ResourceManager.GetString("str_Test_Settings", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Test_Standard() As String
            Get
                Return ResourceManager.GetString("str_Test_Standard", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Test_Time() As String
            Get
                Return ResourceManager.GetString("str_Test_Time", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_The_loaded_traces_do_not_have_the_same_number_of_data_points() As String
            Get
                Return ResourceManager.GetString("str_The_loaded_traces_do_not_have_the_same_number_of_data_points", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_The_loaded_traces_do_not_have_the_same_pulse_width() As String
            Get
                Return ResourceManager.GetString("str_The_loaded_traces_do_not_have_the_same_pulse_width", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_The_loaded_traces_do_not_have_the_same_pulse_width__macro() As String
            Get
                Return ResourceManager.GetString("str_The_loaded_traces_do_not_have_the_same_pulse_width__macro", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_The_loaded_traces_do_not_have_the_same_range() As String
            Get
                Return ResourceManager.GetString("str_The_loaded_traces_do_not_have_the_same_range", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_The_loaded_traces_do_not_have_the_same_range__macro() As String
            Get
                Return ResourceManager.GetString("str_The_loaded_traces_do_not_have_the_same_range__macro", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_The_loaded_traces_do_not_have_the_same_wavelength() As String
            Get
                Return ResourceManager.GetString("str_The_loaded_traces_do_not_have_the_same_wavelength", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_The_loaded_traces_do_not_have_the_same_wavelength__macro() As String
            Get
                Return ResourceManager.GetString("str_The_loaded_traces_do_not_have_the_same_wavelength__macro", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_The_primary_trace_already_has_macro_bend_data() As String
            Get
                Return ResourceManager.GetString("str_The_primary_trace_already_has_macro_bend_data", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_The_primary_trace_has_no_end_of_fiber_event() As String
            Get
                Return ResourceManager.GetString("str_The_primary_trace_has_no_end_of_fiber_event", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_The_primary_trace_must_have_a_longer_wavelength_than_the_secondary_trace() As String
            Get
                Return ResourceManager.GetString("str_The_primary_trace_must_have_a_longer_wavelength_than_the_secondary_trace", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_The_secondary_trace_has_no_end_of_fiber_event() As String
            Get
                Return ResourceManager.GetString("str_The_secondary_trace_has_no_end_of_fiber_event", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_The_selected_traces_have_two_different_lengths() As String
            Get
                Return ResourceManager.GetString("str_The_selected_traces_have_two_different_lengths", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_There_was_a_problem_extracting_that_zip_file() As String
            Get
                Return ResourceManager.GetString("str_There_was_a_problem_extracting_that_zip_file", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Tools() As String
            Get
                Return ResourceManager.GetString("str_Tools", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Transfer_Error() As String
            Get
                Return ResourceManager.GetString("str_Transfer_Error", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Troubleshooting() As String
            Get
                Return ResourceManager.GetString("str_Troubleshooting", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Units() As String
            Get
                Return ResourceManager.GetString("str_Units", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Unknown() As String
            Get
                Return ResourceManager.GetString("str_Unknown", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Upgrade_command_file_was_not_found_in_the_selected_archive() As String
            Get
                Return ResourceManager.GetString("str_Upgrade_command_file_was_not_found_in_the_selected_archive", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Upload_Resource_Files() As String
            Get
                Return ResourceManager.GetString("str_Upload_Resource_Files", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Uploading() As String
            Get
                Return ResourceManager.GetString("str_Uploading", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Version() As String
            Get
                Return ResourceManager.GetString("str_Version", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_View_slash_Edit_Primary_Trace_Header() As String
            Get
                Return ResourceManager.GetString("str_View_slash_Edit_Primary_Trace_Header", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Warning() As String
            Get
                Return ResourceManager.GetString("str_Warning", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Wavelength() As String
            Get
                Return ResourceManager.GetString("str_Wavelength", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Zoom() As String
            Get
                Return ResourceManager.GetString("str_Zoom", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_dB_Offset() As String
            Get
                Return ResourceManager.GetString("str_dB_Offset", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_of() As String
            Get
                Return ResourceManager.GetString("str_of", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property trendPrintFooterS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("trendPrintFooterS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
