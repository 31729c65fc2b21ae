/*
 * Holds a starting and current quantity count for one menu item, keyed by Id; NotMapped keeps the
 * item name and the delete flag out of the database mapping.
 */
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia;

public class MenuItemCounter : INotifyPropertyChanged
{
    [Key]
    public int Id { get; set; }

    public int ItemId { get; set; }

    public int StartQuantity { get; set; }

    public int CurrentQuantity { get; set; }

    [NotMapped]
    public string ItemName { get; set; }
    [NotMapped]
    public bool Delete { get; set; }

    public event PropertyChangedEventHandler PropertyChanged;
}
