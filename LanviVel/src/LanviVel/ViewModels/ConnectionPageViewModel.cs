/*
 * Loads the stored data service IP and port for editing, then validates and saves them. When a
 * connection test through ConnectivityHelpers succeeds, it moves the app on: it pops back if the
 * main page is already loaded, or otherwise replaces the application's root with a phone or tablet
 * main page. ShowNotification drives a coloured message banner through the three Notification
 * properties. Exit saves the settings and then kills the process. Exceptions are reported to App
 * Center and turned into false results instead of propagating.
 */
using System;
using System.Diagnostics;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using LanviVel.Services;
using LanviVel.Utilities;
using CommunityToolkit.Mvvm.ComponentModel;
using CommunityToolkit.Mvvm.Input;
using Microsoft.AppCenter.Crashes;
using Newtonsoft.Json;
using Microsoft.VisualBasic;
using Xamarin.Forms;

namespace LanviVel.ViewModels
{
		public class ConnectionPageViewModel : ObservableObject
		{
				/// <summary>
				/// Nothing in this class sets this flag. SetMainPage reads it to choose between
				/// popping back and replacing the root page.
				/// </summary>
				private bool isMainPageLoaded;
				public bool IsMainPageLoaded
				{
						get => isMainPageLoaded;
						set
						{
								if (isMainPageLoaded == value)
										return;
								isMainPageLoaded = value;
								OnPropertyChanged(nameof(IsMainPageLoaded));
						}
				}
				
				private bool notificationVisible;
				public bool NotificationVisible
				{
						get => notificationVisible;
						set
						{
								if (notificationVisible == value)
										return;
								notificationVisible = value;
								OnPropertyChanged(nameof(NotificationVisible));
						}
				}

				private string notificationMessage;
				public string NotificationMessage
				{
						get => notificationMessage;
						set
						{
								if (string.Equals(notificationMessage, value, StringComparison.Ordinal))
										return;
								notificationMessage = value;
								OnPropertyChanged(nameof(NotificationMessage));
						}
				}

				private Color notificationColor;
				public Color NotificationColor
				{
						get => notificationColor;
						set
						{
								if (notificationColor == value)
										return;
								notificationColor = value;
								OnPropertyChanged(nameof(NotificationColor));
						}
				}

				private string iPAddress;
				public string IPAddress
				{
						get => iPAddress;
						set
						{
								if (string.Equals(iPAddress, value, StringComparison.Ordinal))
										return;
								iPAddress = value;
								OnPropertyChanged(nameof(IPAddress));
						}
				}

				private string port;
				public string Port
				{
						get => port;
						set
						{
								if (string.Equals(port, value, StringComparison.Ordinal))
										return;
								port = value;
								OnPropertyChanged(nameof(Port));
						}
				}

				private RelayCommand testConnectionCommand;
				public RelayCommand TestConnectionCommand
				{
						get => testConnectionCommand;
						set
						{
								if (Equals(testConnectionCommand, value)) return;

								testConnectionCommand = value;
								OnPropertyChanged(nameof(TestConnectionCommand));
						}
				}

				private RelayCommand exitCommand;
				public RelayCommand ExitCommand
				{
						get => exitCommand;
						set
						{
								if (Equals(exitCommand, value)) return;

								exitCommand = value;
								OnPropertyChanged(nameof(ExitCommand));
						}
				}

				public ConnectionPageViewModel()
				{
						try
						{
								// The lambda awaits TestConnection, but the command discards its
								// bool result and returns to its caller at the first await.
								TestConnectionCommand = new RelayCommand(async () => { await TestConnection(); } );
								ExitCommand = new RelayCommand(() => Exit() );

								// Fills IPAddress and Port from storage, so the entry fields start
								// with the saved values.
								GetSettings();
						}
						catch (Exception err)
						{
								Crashes.TrackError(err);
						}
				}

				/// <summary>
				/// This pulls in the saved network settings from the app local storgae
				/// </summary>
				private void GetSettings()
				{
						try
						{
								IPAddress = Utilities.SettingsHelpers.Ip();
								Port = Utilities.SettingsHelpers.Port();
						}
						catch (Exception err)
						{
								Crashes.TrackError(err);
						}
				}

				/// <summary>
				/// This saves the network settings to the app local storage
				/// </summary>
				private bool SaveSettings()
				{
						try
						{
								// Hides any earlier banner, so only the outcome of this attempt is
								// shown.
								NotificationVisible = false;

								if (!IsValidIP())
								{
										ShowNotification("Enter a valid IP Address and try again", Color.Red);
										return false;
								}

								// Information.IsNumeric accepts any numeric text, so a value such
								// as "80.5" passes; no port range is checked.
								if (!Information.IsNumeric(Port))
								{
										ShowNotification("Enter a numeric port and try again", Color.Red);
										return false;
								}

								// The IP was validated before trimming, and the anchored regex
								// rejects surrounding spaces, so an untrimmed address never
								// reaches this line.
								Utilities.SettingsHelpers.SaveSetting("DataServiceIp", IPAddress.Trim());
								Utilities.SettingsHelpers.SaveSetting("DataServicePort", Port.Trim());

								return true;
						}
						catch (Exception err)
						{
								Crashes.TrackError(err);
						}
						// Reached only after an exception has been logged.
						return false;
				}

				/// <summary>
				/// This saves the network settings and tries to connect to the data service at that address and port
				/// </summary>
				private async Task<bool> TestConnection()
				{
						try
						{
								NotificationVisible = false;
								if (SaveSettings())
								{
										// Only an ok result counts as success; any other
										// ServiceCheckResult falls through to the error banner.
										if (await ConnectivityHelpers.ServiceCheck() == ConnectivityHelpers.ServiceCheckResult.ok)
										{
												ShowNotification("Connection successful. Please wait...loading app data", Color.DarkGreen);
												// The two-second pause keeps the success banner
												// visible before the page switch.
												await Task.Delay(2000);
												await SetMainPage();
												return true;
										}
								}

								// Also reached when SaveSettings rejected the input; in that case
								// this message replaces the validation message it had just shown.
								ShowNotification("Connection error. Verify that the data service application is running at the main pos station, check the settings and try again", Color.Red);

						}
						catch (Exception err)
						{
								Crashes.TrackError(err);
						}
						return false;
				}

				/// <summary>
				/// This switches the active app window to the main page or goes back to the previous page
				/// depending on the status
				/// </summary>
				private async Task<bool> SetMainPage()
				{
						try
						{
								// If a main page already exists, this page was pushed on top of
								// it, so popping returns the user there.
								if (IsMainPageLoaded)
								{
										await PagesFactory.PopAsync();
										return true;
								}
								else
								{
										if (Xamarin.Forms.Device.Idiom == TargetIdiom.Phone)
										{
												Application.Current.MainPage = new NavigationPage(new Views.Main.MainPage_Phone());
										}
										else
										{
												Application.Current.MainPage = new NavigationPage(new Views.Main.MainPage());
										}
								}
						}
						catch (Exception err)
						{
								Crashes.TrackError(err);
						}
						// Also returned after the root page has been replaced, so false here does
						// not by itself mean failure.
						return false;
				}

				/// <summary>
				/// This closes the app after backing up any network settings changes
				/// </summary>
				private void Exit()
				{
						try
						{
								// SaveSettings validates first, so an invalid IP or port is not
								// stored, yet the process is still killed; its banner is never
								// seen.
								SaveSettings();
								Process.GetCurrentProcess().Kill();
						}
						catch (Exception err)
						{
								Crashes.TrackError(err);
						}
				}

				/// <summary>
				/// This checks to see if we have a valid IP Address format
				/// </summary>
				private bool IsValidIP()
				{
						try
						{
								Regex regex = new Regex(@"^((25[0-5]|(2[0-4]|1\d|[1-9]|)\d)\.?\b){4}$");
								return regex.IsMatch(IPAddress);
						}
						catch (Exception err)
						{
								Crashes.TrackError(err);
						}
						return false;
				}

				/// <summary>
				/// This just sets up a message to be shown on the page
				/// </summary>
				private void ShowNotification(string text, Color color)
				{
						try
						{
								// Text and colour are set before the banner is made visible, so it
								// never appears with stale content.
								NotificationMessage = text;
								NotificationColor = color;
								NotificationVisible = true;
						}
						catch (Exception err)
						{
								Crashes.TrackError(err);
						}
				}
		}
}
