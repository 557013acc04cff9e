using System;

namespace Pelvera.DocKIT.Controls
{
	/// <summary>
	/// One highlighted piece of formula text. Index is its character offset in the source string,
	/// and Type selects the colour.
	/// </summary>
	public class RTBText
	{
		#region Fields
		private string text;
		private int index;
		private RTBCharacterType type;
		#endregion

		#region Constructor
		/// <summary>
		/// Fields stay unset until assigned: null text, index 0, and the enum's default type.
		/// </summary>
		public RTBText() { }
		public RTBText(string text, int index, RTBCharacterType type)
		{
			this.text = text;
			this.index = index;
			this.type = type;
		}
		#endregion

		#region Properites
		/// <summary>
		/// Gets or sets the Text property.
		/// </summary>
		public string Text
		{
			get { return this.text; }
			set { this.text = value; }
		}

		/// <summary>
		/// Gets or sets the Index property.
		/// </summary>
		public int Index
		{
			get { return this.index; }
			set { this.index = value; }
		}

		/// <summary>
		/// Gets or sets the Type property.
		/// </summary>
		public RTBCharacterType Type
		{
			get { return this.type; }
			set { this.type = value; }
		}
		#endregion
	}
}
