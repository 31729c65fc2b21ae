using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Security.Cryptography;
using Xamarin.Forms;
using Xamarin.Forms.Shapes;
using Rectangle = Xamarin.Forms.Rectangle;
namespace LormeTia
{
	public class SeatingChartButtonInfo : INotifyPropertyChanged
	{
		private Color _buttonColor;
		private Rectangle _rectangle = new Rectangle();
		private GeometryGroup _geometryGroup = new GeometryGroup();
		private int _seatingChartId;
		private int _roomId;
		private double _x;
		private double _y;
		private double _width;
		private double _height;
		private bool _imageOnly = false;
		private bool _isVisible = false;
		private string _displayName = "";
		public Color ButtonColor
		{
			get
			{
				return _buttonColor;
			}
			set
			{
				SeatingChartButtonInfo seatingChartButtonInfo = this;
				if (_buttonColor != value)
				{
					_buttonColor = value;
					seatingChartButtonInfo.OnPropertyChanged(PropertyChangedEventArgsCache.ButtonColor);
				}
			}
		}

		public Rectangle Rectangle
		{
			get
			{
				return _rectangle;
			}
			set
			{
				SeatingChartButtonInfo seatingChartButtonInfo = this;
				if (_rectangle != value)
				{
					_rectangle = value;
					seatingChartButtonInfo.OnPropertyChanged(PropertyChangedEventArgsCache.Rectangle);
				}
			}
		}

		public GeometryGroup GeometryGroup
		{
			get
			{
				return _geometryGroup;
			}
			set
			{
				SeatingChartButtonInfo seatingChartButtonInfo = this;
				if (!object.Equals(_geometryGroup, value))
				{
					_geometryGroup = value;
					seatingChartButtonInfo.OnPropertyChanged(PropertyChangedEventArgsCache.GeometryGroup);
				}
			}
		}

		public int SeatingChartId
		{
			get
			{
				return _seatingChartId;
			}
			set
			{
				SeatingChartButtonInfo seatingChartButtonInfo = this;
				if (_seatingChartId != value)
				{
					_seatingChartId = value;
					seatingChartButtonInfo.OnPropertyChanged(PropertyChangedEventArgsCache.SeatingChartId);
				}
			}
		}

		public int RoomId
		{
			get
			{
				return _roomId;
			}
			set
			{
				SeatingChartButtonInfo seatingChartButtonInfo = this;
				if (_roomId != value)
				{
					_roomId = value;
					seatingChartButtonInfo.OnPropertyChanged(PropertyChangedEventArgsCache.RoomId);
				}
			}
		}

		public double X
		{
			get
			{
				return _x;
			}
			set
			{
				SeatingChartButtonInfo seatingChartButtonInfo = this;
				if (_x != value)
				{
					_x = value;
					seatingChartButtonInfo.OnPropertyChanged(PropertyChangedEventArgsCache.X);
				}
			}
		}

		public double Y
		{
			get
			{
				return _y;
			}
			set
			{
				SeatingChartButtonInfo seatingChartButtonInfo = this;
				if (_y != value)
				{
					_y = value;
					seatingChartButtonInfo.OnPropertyChanged(PropertyChangedEventArgsCache.Y);
				}
			}
		}

		public double Width
		{
			get
			{
				return _width;
			}
			set
			{
				SeatingChartButtonInfo seatingChartButtonInfo = this;
				if (_width != value)
				{
					_width = value;
					seatingChartButtonInfo.OnPropertyChanged(PropertyChangedEventArgsCache.Width);
				}
			}
		}

		public double Height
		{
			get
			{
				return _height;
			}
			set
			{
				SeatingChartButtonInfo seatingChartButtonInfo = this;
				if (_height != value)
				{
					_height = value;
					seatingChartButtonInfo.OnPropertyChanged(PropertyChangedEventArgsCache.Height);
				}
			}
		}

		public bool ImageOnly
		{
			get
			{
				return _imageOnly;
			}
			set
			{
				SeatingChartButtonInfo seatingChartButtonInfo = this;
				if (_imageOnly != value)
				{
					_imageOnly = value;
					seatingChartButtonInfo.OnPropertyChanged(PropertyChangedEventArgsCache.ImageOnly);
				}
			}
		}

		public bool IsVisible
		{
			get
			{
				return _isVisible;
			}
			set
			{
				SeatingChartButtonInfo seatingChartButtonInfo = this;
				if (_isVisible != value)
				{
					_isVisible = value;
					seatingChartButtonInfo.OnPropertyChanged(PropertyChangedEventArgsCache.IsVisible);
				}
			}
		}

		public string DisplayName
		{
			get
			{
				return _displayName;
			}
			set
			{
				SeatingChartButtonInfo seatingChartButtonInfo = this;
				if (!string.Equals(_displayName, value, StringComparison.Ordinal))
				{
					_displayName = value;
					seatingChartButtonInfo.OnPropertyChanged(PropertyChangedEventArgsCache.DisplayName);
				}
			}
		}

		public event PropertyChangedEventHandler PropertyChanged;

		[GeneratedCode("PropertyChanged.Fody", "4.1.0.0")]
		[DebuggerNonUserCode]
		protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
		{
			this.PropertyChanged?.Invoke(this, eventArgs);
		}
	}
}
