/*
 * Stores a named HTML template as a row keyed by TemplateID. The constructor gives it a fresh
 * RowGuid and sets IsSynced to false. StoreId and MerchantId are NotMapped and stay off the table.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace LormeTia
{
    public class HTMLTemplate
    {
        public HTMLTemplate()
        {
            RowGuid = System.Guid.NewGuid();
            IsSynced = false;
        }
        [Key]
        public int TemplateID { get; set; }
        [StringLength(50)]
        public string TemplateName { get; set; }
        public string Template { get; set; }
        public System.Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }
        [NotMapped]
        public string StoreId { get; set; }
        [NotMapped]
        public string MerchantId { get; set; }
    }
}
