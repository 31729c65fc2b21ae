/*
 * Holds the settings of one configurable button: its text, colours, image data and the kind of
 * image it shows. Setting dnImageType drives the rest, because its setter derives six enable and
 * visibility flags from the chosen ButtonImageType and then raises PropertyChanged for dnImageType
 * alone. Members marked IgnoreDataMember are screen state that serialization skips, while the
 * other public properties, three boolean flags among them, are kept with the settings.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Runtime.Serialization;

namespace LormeTia;

public class ButtonSettingsInfo : INotifyPropertyChanged
{
    /// <summary>
    /// Backing field for dnImageType. It starts at 0, so assigning 0 to a new instance hits the
    /// equality guard and leaves every derived flag at false.
    /// </summary>
    int _dnImageType;

		

    protected virtual void OnPropertyChanged(string PropertyName)
    {
        PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(PropertyName));
    }

    public event PropertyChangedEventHandler? PropertyChanged;

    [IgnoreDataMember]
    public ObservableCollection<BuiltInImageInfo>? BuiltInImagesList
    {
        get;
        set;
    }

    /// <summary>
    /// Image as a byte array in png format
    /// </summary>
    public byte[]? BitmapImage
    {
        get;
        set;
    }

    /// <summary>
    /// Name of a Built In Vector Image ex : INFORMATIONCIRCLE
    /// </summary>
    public string? VectorImage
    {
        get;
        set;
    }

    [IgnoreDataMember]
    public bool ImageNotInUseTextBlockVisible 
    { 
        get; 
        set; 
    }

    [IgnoreDataMember]
    public bool ChangeImageTextBlockVisible 
    { 
        get; 
        set; 
    }

    public bool ImageSelectEnabled 
    { 
        get; 
        set; 
    }


    public bool ImageTypeComboEnabled 
    { 
        get; 
        set; 
    }


    public bool PathFillEnabled 
    { 
        get; 
        set; 
    }

    [IgnoreDataMember]
    public bool XamlBuiltInImagesComboVisible 
    { 
        get; 
        set;
    }

    [IgnoreDataMember]
    public bool XamlPathComboVisible 
    { 
        get; 
        set; 
    }

    public string? ButtonText 
    { 
        get; 
        set; 
    }

    public string? dnButtonForeground 
    { 
        get; 
        set; 
    }

    public string? dnButtonBackground 
    { 
        get; 
        set; 
    }

    public string? dnImageFill 
    { 
        get; 
        set; 
    }
    
    public int dnImagePathId
    {
        get;
        set;
    }

    public int dnImageType
    {
        get => _dnImageType;

        set
        {
            // An unchanged value returns here: no flag is recomputed and no event is raised.
            if (_dnImageType == value)
                return;

            _dnImageType = value;
			try
			{
				// All six flags are recomputed on each change. VectorImageAndText sets PathFill,
				// ImageSelect, the path combo and ChangeImage to true. BuiltInImageNoText sets
				// PathFill, the built-in combo and ChangeImage to true but ImageSelect to false.
				// TextOnly leaves only ImageNotInUse true. A value matching none of the named
				// members leaves ImageSelect and ChangeImage true and the rest false.
				PathFillEnabled = dnImageType == (int)Enums.ButtonImageType.VectorImageAndText | dnImageType == (int)Enums.ButtonImageType.VectorImageNoText | dnImageType == (int)Enums.ButtonImageType.BuiltInImageAndText | dnImageType == (int)Enums.ButtonImageType.BuiltInImageNoText;
				ImageSelectEnabled = dnImageType != (int)Enums.ButtonImageType.TextOnly && dnImageType != (int)Enums.ButtonImageType.BuiltInImageAndText && dnImageType != (int)Enums.ButtonImageType.BuiltInImageNoText;
				XamlPathComboVisible =  dnImageType == (int)Enums.ButtonImageType.VectorImageAndText | dnImageType == (int)Enums.ButtonImageType.VectorImageNoText;
				XamlBuiltInImagesComboVisible = dnImageType == (int)Enums.ButtonImageType.BuiltInImageAndText || dnImageType == (int)Enums.ButtonImageType.BuiltInImageNoText;
				ImageNotInUseTextBlockVisible = dnImageType == (int)Enums.ButtonImageType.TextOnly;
				ChangeImageTextBlockVisible = dnImageType != (int)Enums.ButtonImageType.TextOnly;
			}
			catch (Exception e)
			{
				// A failure while setting the flags is logged and swallowed, so the notification
				// below still fires.
				SettingsHelpers.ErrorLog.WriteErrorLog(exc: e, sourceFilePath: @"C:\Users\PosUser\Desktop\Amigo9\.Net Projects\IxdeRia\Unmapped\ButtonSettingsInfo.cs", sourceLineNumber: 69);
			}

			OnPropertyChanged("dnImageType");
        }
    }
}
