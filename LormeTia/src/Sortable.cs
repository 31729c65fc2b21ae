/*
 * Holds one sort setting (field, direction and order); the toolkit generates observable SortField,
 * SortDirection and SortOrder properties from these fields.
 */
namespace LormeTia
{
    using CommunityToolkit.Mvvm.ComponentModel;

    public partial class Sortable : ObservableObject
    {
        #region Fields

        [ObservableProperty]
        public string sortField;

        [ObservableProperty]
        public string sortDirection;

        [ObservableProperty]
        public short sortOrder;
        #endregion
    }
}
