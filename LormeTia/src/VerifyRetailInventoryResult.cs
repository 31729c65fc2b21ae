/*
 * Plain result of a retail inventory check: a success flag, the item name, four quantities held as
 * doubles, and a message text, with no checking logic.
 */
namespace LormeTia
{
	public class VerifyRetailInventoryResult
	{
		public bool IsSuccessful
		{
			get;
			set;
		}

		public string ItemName
		{
			get;
			set;
		}

		public double QuantityOnHand
		{
			get;
			set;
		}

		public double QuantityAlreadyOnOrder
		{
			get;
			set;
		}

		public double QuantityRequested
		{
			get;
			set;
		}

		public double RetailCount
		{
			get;
			set;
		}

		public string NotValidMessage
		{
			get;
			set;
		}
	}
}
