/*
 * Links a regular item to an optional group of modifiers, storing sort order and a mandatory flag,
 * and also carries display state for one row that switches between a settings view and a modifiers
 * view. NotMapped members hold group details, the Modifiers list and button state, so Entity
 * Framework neither loads nor saves them. The constructor starts in the settings view, and
 * SettingsButtonClicked swaps the two visibility flags together with the button's path data and
 * tooltip.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Runtime.Serialization;

namespace LormeTia;

public class MenuOptionalAssignment : INotifyPropertyChanged
{
    /// <summary>
    /// Path geometry for the settings button while the settings view is showing, paired with the
    /// tooltip that offers the modifiers.
    /// </summary>
    private const string XamlPathOptionCirclesIcon = "M14.283,36.868c-7.036,0-12.738,5.703-12.738,12.738s5.702,12.738,12.738,12.738c7.036,0,12.737-5.703,12.737-12.738   S21.318,36.868,14.283,36.868z M14.283,57.249c-4.222,0-7.643-3.423-7.643-7.643s3.421-7.643,7.643-7.643   c4.221,0,7.642,3.422,7.642,7.643S18.504,57.249,14.283,57.249z M49.949,36.868c-7.037,0-12.739,5.703-12.739,12.738   s5.703,12.738,12.739,12.738c7.036,0,12.737-5.703,12.737-12.738S56.984,36.868,49.949,36.868z M49.949,57.249   c-4.223,0-7.644-3.423-7.644-7.643s3.421-7.643,7.644-7.643c4.221,0,7.641,3.422,7.641,7.643S54.17,57.249,49.949,57.249z    M85.612,36.868c-7.034,0-12.737,5.703-12.737,12.738s5.703,12.738,12.737,12.738s12.738-5.703,12.738-12.738   S92.646,36.868,85.612,36.868z M85.612,57.249c-4.222,0-7.643-3.423-7.643-7.643s3.421-7.643,7.643-7.643s7.643,3.422,7.643,7.643   S89.834,57.249,85.612,57.249z";
    /// <summary>
    /// Path geometry for the button while the modifiers view is showing, paired with the tooltip
    /// that offers the settings.
    /// </summary>
    private const string XamlPathGearIcon = "F1 M 39.0926,27.7941L 44.1899,23.4223C 45.1468,23.8291 46.0554,24.3274 46.9048,24.9062L 45.9892,31.5559L 52.685,32.0689C 53.068,33.0162 53.362,34.009 53.5566,35.037L 48.2059,39.0926L 52.5777,44.1899C 52.1709,45.1468 51.6726,46.0554 51.0938,46.9048L 44.4441,45.9892L 43.9311,52.685C 42.9838,53.068 41.9909,53.3619 40.963,53.5565L 36.9074,48.2059L 31.8101,52.5777C 30.8532,52.1709 29.9446,51.6726 29.0952,51.0938L 30.0108,44.4441L 23.315,43.931C 22.932,42.9837 22.638,41.9909 22.4434,40.963L 27.7941,36.9074L 23.4223,31.8101C 23.8291,30.8532 24.3274,29.9446 24.9062,29.0952L 31.5559,30.0108L 32.0689,23.315C 33.0162,22.932 34.0091,22.638 35.037,22.4434L 39.0926,27.7941 Z M 38,31.6667C 34.5022,31.6667 31.6667,34.5022 31.6667,38C 31.6667,41.4978 34.5022,44.3333 38,44.3333C 41.4978,44.3333 44.3333,41.4978 44.3333,38C 44.3333,34.5022 41.4978,31.6667 38,31.6667 Z ";

    public MenuOptionalAssignment()
    {
        // Exceptions are logged and not rethrown, so an instance is still returned, though members
        // after the failing step may be left unset.
        try
        {
            _clickToViewModifiersText = "Click to view the modifiers in this group";
            _clickToViewSettingsText = "Click to view the modifier assignment settings";
            // Starts as an empty list rather than null, so callers can add modifiers without a
            // null check.
            Modifiers = [];
            SettingsVisible = true;
            ModifiersVisible = false;
            SettingsButtonPathData = XamlPathOptionCirclesIcon;
            SettingsButtonTooltipText = _clickToViewModifiersText;
            // Each new instance gets its own GUID, and IsSynced starts false.
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }
        catch (Exception e)
        {
            SettingsHelpers.ErrorLog.WriteErrorLog(e);
        }
    }

    /// <summary>
    /// The two visibility flags are always set as opposites, and the icon and tooltip describe the
    /// view the next click will show. For example, from the constructed state one click shows the
    /// modifiers with the gear path and the settings tooltip, and a second click restores the
    /// starting state.
    /// </summary>
    private void SettingsButtonClicked()
    {
        //Flip the view
        try
        {
            if(SettingsVisible)
            {
                SettingsVisible = false;
                ModifiersVisible = true;
                SettingsButtonPathData = XamlPathGearIcon;
                SettingsButtonTooltipText = _clickToViewSettingsText;
            }
            else
            {
                SettingsVisible = true;
                ModifiersVisible = false;
                SettingsButtonPathData = XamlPathOptionCirclesIcon;
                SettingsButtonTooltipText = _clickToViewModifiersText;
            }
        }
        catch (Exception e)
        {
            SettingsHelpers.ErrorLog.WriteErrorLog(e);
        }
    }

    [Key]
    public int MenuOptionalMapId { get; set; }

    public int? RegularItemId { get; set; }

    public int? OptionalGroupId { get; set; }

    public int? SortOrder { get; set; }

    public bool? Mandatory { get; set; }

    [NotMapped]
    public string GroupDescription { get; set; }

    [NotMapped]
    public string GroupAdditionalInfo { get; set; }

    [NotMapped]
    public bool Exclusive { get; set; }

    /// <summary>
    /// IgnoreDataMember leaves this UI flag out of data contract serialization, and NotMapped
    /// leaves it out of the database mapping.
    /// </summary>
    [NotMapped]
    [IgnoreDataMember]
    public bool MakeMandatoryButtonVisible { get; set; }

    [NotMapped]
    [IgnoreDataMember]
    public bool MakeOptionalButtonVisible { get; set; }

    [NotMapped]
    private string _clickToViewModifiersText;
    [NotMapped]
    private string _clickToViewSettingsText;
    [NotMapped]
    public string SettingsButtonPathData { get; set; }
    [NotMapped]
    public string SettingsButtonTooltipText { get; set; }
    [NotMapped]
    [IgnoreDataMember]
    public bool SettingsVisible { get; set; }

    [NotMapped]
    [IgnoreDataMember]
    public bool ModifiersVisible { get; set; }

    /// <summary>
    /// Being NotMapped, this list is not loaded or saved through Entity Framework with the
    /// assignment row.
    /// </summary>
    [NotMapped]
    public List<_Optional> Modifiers { get; set; }

    public Guid RowGuid { get; set; }
    public bool? IsSynced { get; set; }
    public string StoreId { get; set; }

    [NotMapped]
    public string MerchantId { get; set; }

    [NotMapped]
    public string ToolTipModifiersList { get; set; }

    public event PropertyChangedEventHandler PropertyChanged;
}
