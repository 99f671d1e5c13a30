/*
 * Holds string constants for licensing checks: version numbers in major.minor form, each grouped
 * in a region with the feature names licensed under that version. The class is static and holds no
 * state, so callers only read these values and pass them to licensing code.
 */
namespace Infragistics
{
    /// <summary>
    /// Contains constants that identify the version and feature name string for 
    /// checking licensing for a feature.
    /// </summary>
	internal static class FeatureInfo
	{
		#region Version_9_2
		/// <summary>
		/// A version constant pairs with the feature name constants that follow it, up to the next
		/// version constant.
		/// </summary>
		internal const string Version_9_2 = "9.2";

        internal const string FeatureName_ColumnMovingIndicators = "ColumnMovingIndicators";
        internal const string FeatureName_ControlContainerEditor = "ControlContainerEditor";
        internal const string FeatureName_RowSelectorStateSpecificImages = "RowSelectorStateSpecificImages";
        internal const string FeatureName_UltraTilePanel = "UltraTilePanel";

        internal const string FeatureName_UltraTimeLineView = "UltraTimeLineView";

        internal const string FeatureName_CellActiveAppearance = "CellActiveAppearance";
		#endregion //Version_9_2

        #region Version_10_1

        /// <summary>
        /// Const values are copied into the code that uses them when it compiles, so changing one
        /// means rebuilding every caller.
        /// </summary>
        internal const string Version_10_1 = "10.1";

        internal const string FeatureName_AutoSuggestFilterMode = "AutoSuggestFilterMode";
        internal const string FeatureName_UltraGanttView = "UltraGanttView";

        internal const string FeatureName_UltraSplitter = "UltraSplitter";
        internal const string FeatureName_ActivityIndicator = "ActivityIndicator";
        internal const string FeatureName_UltraMessageBox= "UltraMessageBox";

        /// <summary>
        /// The value leaves out the UltraGanttView prefix that the constant's name carries, so it
        /// only tells features apart when combined with the UltraGanttView feature name.
        /// </summary>
        internal const string SubFeatureName_UltraGanttView_TaskSettings = "TaskSettings";

        #endregion Version_10_1

        #region Version_10_2

        internal const string Version_10_2 = "10.2";

        /// <summary>
        /// Here the value repeats the full constant name, with the owning control's name and an
        /// underscore as its prefix.
        /// </summary>
        internal const string FeatureName_UltraGanttView_TaskWorkingHourMode = "UltraGanttView_TaskWorkingHourMode";
        internal const string FeatureName_UltraFormManager = "UltraGridWordWriter";
        internal const string FeatureName_RuntimeDialogRestyling = "RuntimeDialogRestyling";
        internal const string FeatureName_TimeSpanEditor = "TimeSpanEditor";

        #endregion Version_10_2

        #region Version_10_3

        internal const string Version_10_3 = "10.3";

        internal const string FeatureName_Office2010BackStage = "Office2010BackStage";
        internal const string FeatureName_Editors_WindowsMessages = "Editors_WindowsMessages";
        internal const string FeatureName_Office2010Ribbon = "Office2010Ribbon";

        #endregion Version_10_3

        #region Version_11_1
        internal const string Version_11_1 = "11.1";

        internal const string FeatureName_IGWord = "IGWord";
        internal const string FeatureName_WinGridWordWriter = "WinGridWordWriter";
        internal const string FeatureName_RibbonCustomizaton = "RibbonCustomization";
        internal const string FeatureName_FormattedTextWordWriter = "FormattedTextWordWriter";
        internal const string FeatureName_IGWordDOM = "IGWordDOM";
        #endregion Version_11_1
    }
}
