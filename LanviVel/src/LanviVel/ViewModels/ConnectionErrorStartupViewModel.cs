using System;
using System.Diagnostics;
using System.Net.Http;
using System.Threading.Tasks;
using LanviVel.Services;
using LanviVel.Utilities;
using CommunityToolkit.Mvvm.ComponentModel;
using CommunityToolkit.Mvvm.Input;
using Microsoft.AppCenter.Crashes;
using Newtonsoft.Json;
using Xamarin.Forms;
using Xamarin.Forms.Internals;

namespace LanviVel.ViewModels
{
		/// <summary>
		/// This viewmodel is used when the main data cant be loaded for some reason.
		/// It sets up a screen that alerts the user that the data is not available.
		/// </summary>
		internal class ConnectionErrorStartupViewModel : ObservableObject
		{
				/// <summary>
				/// One client serves every test press, and its three-second timeout keeps an
				/// unreachable address from holding the page up.
				/// </summary>
				private HttpClient httpClient;

				private AsyncRelayCommand _testCommand;
				public AsyncRelayCommand TestCommand
				{
						get => _testCommand;
						set
						{
								if (Equals(_testCommand, value)) return;

								_testCommand = value;
								OnPropertyChanged(nameof(TestCommand));
						}
				}

				private RelayCommand _exitCommand;
				public RelayCommand ExitCommand
				{
						get => _exitCommand;
						set
						{
								if (Equals(_exitCommand, value)) return;

								_exitCommand = value;
								OnPropertyChanged(nameof(ExitCommand));
						}
				}

				private string computerName;
				public string ComputerName
				{
						get => computerName;
						set
						{
								if (string.Equals(computerName, value, StringComparison.Ordinal))
										return;
								computerName = value;
								OnPropertyChanged(nameof(ComputerName));
						}
				}

				private string networkPort;
				public string NetworkPort
				{
						get => networkPort;
						set
						{
								if (string.Equals(networkPort, value, StringComparison.Ordinal))
										return;
								networkPort = value;
								OnPropertyChanged(nameof(NetworkPort));
						}
				}

				private string errorText;
				public string ErrorText
				{
						get => errorText;
						set
						{
								if (string.Equals(errorText, value, StringComparison.Ordinal))
										return;
								errorText = value;
								OnPropertyChanged(nameof(ErrorText));
						}
				}

				private Color errorBackgroundColor;
				public Color ErrorBackgroundColor
				{
						get => errorBackgroundColor;
						set
						{
								if (errorBackgroundColor == value)
										return;
								errorBackgroundColor = value;
								OnPropertyChanged(nameof(ErrorBackgroundColor));
						}
				}

				private bool isVisible;
				public bool IsVisible
				{
						get => isVisible;
						set
						{
								if (isVisible == value)
										return;
								isVisible = value;
								OnPropertyChanged(nameof(IsVisible));
						}
				}

				public ConnectionErrorStartupViewModel()
				{
						try
						{
								IsVisible = true;

								// The can-execute check always returns true, so notifying it after
								// a test only refreshes the button state.
								TestCommand = new AsyncRelayCommand(async () => await Test(), TestCommandCanExecute);
								ExitCommand = new RelayCommand(() => Exit());

								httpClient = new HttpClient();
								// Three seconds, given as days, hours, minutes and seconds.
								httpClient.Timeout = new TimeSpan(0, 0, 0, 3);

								ErrorText = "No connection...check the settings and try again";
								ErrorBackgroundColor = Color.Red;

								// Runs after the default error text is set, so loading the saved
								// address never clears the red warning.
								InitialSetup();
						}
						catch (Exception err)
						{
								Crashes.TrackError(err);
						}
				}

				/// <summary>
				/// This sets the network variables to the values that were stored in the app settings
				/// </summary>
				private void InitialSetup()
				{
						try
						{
								ComputerName = Utilities.SettingsHelpers.Ip();
								NetworkPort = Utilities.SettingsHelpers.Port();
						}
						catch (Exception err)
						{
								Crashes.TrackError(err);
						}
				}

				/// <summary>
				/// This just determines if the Test button is available
				/// </summary>
				private bool TestCommandCanExecute()
				{
						return true;
				}

				/// <summary>
				/// This saves the network settings to the basic app settings
				/// </summary>
				private void SaveSettings()
				{
						try
						{
								// Trim fails with an exception if either field is null; the catch
								// then logs it and nothing is saved.
								Utilities.SettingsHelpers.SaveSetting("DataServiceIp", ComputerName.Trim());
								Utilities.SettingsHelpers.SaveSetting("DataServicePort", NetworkPort.Trim());
						}
						catch (Exception err)
						{
								Crashes.TrackError(err);
						}
				}

				/// <summary>
				/// This saves any changes and closes the app
				/// </summary>
				private void Exit()
				{
						try
						{
								SaveSettings();
								// Settings are saved first because killing the process ends the
								// app at once and nothing runs after it.
								Process.GetCurrentProcess().Kill();
						}
						catch (Exception err)
						{
								Crashes.TrackError(err);
						}
				}

				/// <summary>
				/// This is called when the Test button is pressed. It saves the network settings
				/// and checks the data service for an active connection
				/// </summary>
				private async Task<bool> Test()
				{
						try
						{
								ErrorText = "Please wait...testing connection";
								ErrorBackgroundColor = Color.DarkGoldenrod;

								// The settings are written before the check because the heartbeat
								// address is built from the saved settings, not from the fields.
								SaveSettings();
								if (await ServiceCheck())
								{
										ErrorText = "Please wait...testing connection";

										if (Xamarin.Forms.Device.Idiom == TargetIdiom.Phone)
										{
												// Phones get their own main page; every other idiom,
												// tablets included, gets the standard one.
												Application.Current.MainPage = new NavigationPage(new Views.Main.MainPage_Phone());
										}
										else
										{
												Application.Current.MainPage = new NavigationPage(new Views.Main.MainPage());
										}

										IsVisible = false;
										// The main page is replaced before popping, so the pop
										// works on the new navigation stack.
										await PagesFactory.PopAsync();
								}
								TestCommand.NotifyCanExecuteChanged();
								// Returns true whenever no exception escaped, even if the service
								// check failed.
								return true;
						}
						catch
						{
								TestCommand.NotifyCanExecuteChanged();
								return false;
						}
				}

				/// <summary>
				/// This attempts to connect to the data service using the supplied IP information
				/// </summary>
				private async Task<bool> ServiceCheck()
				{
						try
						{
								// The heartbeat endpoint is appended to the saved base address, so
								// that address must end with a separator.
								HttpResponseMessage response = await httpClient.GetAsync(Utilities.SettingsHelpers.BaseAddress() + "utilities/heartbeat");
								// This blocks on the body read; a body that is not a JSON boolean
								// throws and is handled as a failed connection.
								string errorResponse = response.Content.ReadAsStringAsync().Result;
								bool lDeserializedErrorResponse = JsonConvert.DeserializeObject<bool>(errorResponse);

								// A reachable service that answers false is handled the same as no
								// connection.
								if (!lDeserializedErrorResponse)
								{
										ErrorBackgroundColor = Color.Red;
										ErrorText = "No connection...check the settings and try again";
										return false;
								}

								ErrorBackgroundColor = Color.DarkGreen;
								ErrorText = "Connected to data service...downloading data";
								return true;
						}
						catch (Exception err)
						{
								ErrorBackgroundColor = Color.Red;
								ErrorText = "No connection...check the settings and try again";
								Crashes.TrackError(err);
								return false;
						}
				}
		}
}
