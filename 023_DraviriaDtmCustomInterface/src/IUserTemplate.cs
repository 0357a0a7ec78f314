namespace Draviria.DtmCustomInterface
{
    /// <summary>
    /// User parameter templates of a device DTM: implemented by the inverter DTM (014 FdtInterfaceImpl),
    /// called by the integration layer (012 Device) through the DTM object.
    /// </summary>
    public interface IUserTemplate
    {
        string[] GetTemplateList();
        UserTmplResult DeleteTemplate(string templateId);
        UserTmplResult OpenTemplate(string templateId);
        UserTmplResult ImportTemplate(string templateId, string filename);
        UserTmplResult CloseTemplate(string templateId);
        TemplateInfo GetTemplateInfo(string templateId);
        UserTmplResult SetTemplateInfo(string templateId, TemplateInfo info);
        TemplateParameter[] GetTemplateItems(string templateId);
        UserTmplResult WriteTemplateValue(string parameterId, string value);
        UserTmplResult AddTemplateItem(string[] parameterId, bool undo);
        UserTmplResult DelTemplateItem(string[] parameterId);
        UserTmplResult ExportTemplateFile(string filename);
        UserTmplResult ConvertTemplate();
        UserTmplResult ApplyTemplate();
        UserTmplResult SaveTemplate();
        bool IsTemplateWorking { get; }
        bool IsTemplateDirty { get; }
        bool IsTemplateConvertible { get; }
        bool IsTemplateConvertRequired { get; }
        /// <summary>Message asked before a template of another model type is used.</summary>
        string TypeChangeCheck { get; }
        /// <summary>Caption of the confirmation messages.</summary>
        string Confirmation { get; }
    }

    /// <summary>Result of a template operation. Normal is the same as OK.</summary>
    public enum UserTmplResult
    {
        OK = 0,
        Normal = OK,
        NO_EFFECTIVE_DATA,
        CONVERT_FAILED,
        INVALID_FILE,
        REQUIRES_CONVERSION,
        ALREADY_OPENED,
    }
}
