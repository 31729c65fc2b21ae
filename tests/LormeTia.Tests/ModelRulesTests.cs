using System.Collections.Generic;
using System.ComponentModel;
using LormeTia;
using Xunit;

namespace LormeTia.Tests
{
    /// <summary>
    /// Rules that the models of LormeTia hold themselves and that the screens rely on.
    /// </summary>
    public class ModelRulesTests
    {
        [Fact]
        public void CustomerDetail_BuildsDistanceDurationText()
        {
            var detail = new CustomerDetail { Distance = "3.2 km" };
            // Nothing is built until Duration is known.
            Assert.Null(detail.DistanceDurationText);

            detail.Duration = "10 mins";
            Assert.Equal("3.2 km / 10 mins", detail.DistanceDurationText);
            Assert.Equal("DimGray", detail.DistanceDurationTextBG);

            var noDigits = new CustomerDetail { Duration = "", Distance = "far" };
            Assert.Equal("far", noDigits.DistanceDurationText);
            Assert.Equal("Transparent", noDigits.DistanceDurationTextBG);
        }

        [Theory]
        [InlineData(0, false, false, false, false, true)]
        [InlineData(1, true, true, true, false, false)]
        [InlineData(2, false, true, false, false, false)]
        [InlineData(5, true, false, false, true, false)]
        public void ButtonSettingsInfo_ImageTypeSetsEditorFlags(int imageType, bool pathFill, bool imageSelect,
            bool pathCombo, bool builtInCombo, bool notInUse)
        {
            var settings = new ButtonSettingsInfo();
            var changed = new List<string>();
            // The setter skips an equal value, so start from another type than the one tested.
            settings.dnImageType = imageType == 1 ? 2 : 1;
            ((INotifyPropertyChanged)settings).PropertyChanged += (s, e) => changed.Add(e.PropertyName);
            settings.dnImageType = imageType;

            Assert.Equal(pathFill, settings.PathFillEnabled);
            Assert.Equal(imageSelect, settings.ImageSelectEnabled);
            Assert.Equal(pathCombo, settings.XamlPathComboVisible);
            Assert.Equal(builtInCombo, settings.XamlBuiltInImagesComboVisible);
            Assert.Equal(notInUse, settings.ImageNotInUseTextBlockVisible);
            Assert.Equal(!notInUse, settings.ChangeImageTextBlockVisible);
            Assert.Contains("dnImageType", changed);
        }

        [Fact]
        public void Messages_StartWithEmptyPayloads()
        {
            var notice = new NotificationMessageInfo();
            Assert.Equal("", notice.Message);
            Assert.Equal("", notice.Title);
            Assert.Empty(new StandardMessages.GoogleMapsMakeRouteMessage().GoogleMapsList);
            Assert.Empty(new GuestCheck().OrderItems);
        }

        [Fact]
        public void Enums_OtherNamesShareTheValueTheReceiverChecks()
        {
            // The main window colours only Failure, Warning and Success; senders use other names.
            Assert.Equal(NotificationMessageType.Failure, NotificationMessageType.Error);
            Assert.Equal(NotificationMessageType.Warning, NotificationMessageType.WarningNotification);
            Assert.Equal(NotificationMessageType.Success, NotificationMessageType.SuccessNotification);
            // The order entry screen opens the editor that the repository asks for.
            Assert.Equal(EditorType.RegularMenuItem, EditorType.MenuItems);
            // Setting editors pick the table by data type, whichever name the caller uses.
            Assert.Equal(Enums.eLocationSettingDataType._boolean, Enums.eLocationSettingDataType.BooleanVal);
            Assert.Equal(Enums.eLocationSettingDataType._string, Enums.eLocationSettingDataType.StringValue);
        }
    }
}
