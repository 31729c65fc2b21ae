using PropertyChanged;

namespace LormeTia
{
    /// <summary>
    /// One row of the HTML templates list as the data service sends it: the HtmlTemplates columns
    /// without the sync fields.
    /// </summary>
    [AddINotifyPropertyChangedInterface]
    public class HTMLTemplateInfo
    {
        public int TemplateID { get; set; }
        public string TemplateName { get; set; }
        public string Template { get; set; }
    }
}
