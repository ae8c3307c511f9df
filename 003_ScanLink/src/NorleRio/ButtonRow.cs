/*
 * Lays out one horizontal row of KeyButton objects, one per string in data, each placed to the
 * right of the previous one by its width plus a gap. Position, a 20 by 20 button size and a 1-unit
 * gap are scaled through SIPControl. Add and the size and gap setters rebuild every button, while
 * Left, Top and Data only store values until InitButtons runs again.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace NorleRio
{
	public class ButtonRow
	{
		private int left;
		private int top;
		private string[] data;
		private ArrayList buttons;
		int buttonWidth;
		int buttonHeight;
		int space;
	
		public ButtonRow(string[] data,int left, int top)
		{
			buttons = new ArrayList();
			this.data = data;
			this.left = SIPControl.XFactor(left);
			this.top = SIPControl.YFactor(top);
			buttonWidth = SIPControl.XFactor(20);
			buttonHeight = SIPControl.YFactor(20);
			space = SIPControl.XFactor(1);
			InitButtons();
		}
		public void Add(string text)
		{
			// Data must be non-null. The array grows by one and the list is cleared, so every
			// button, old ones included, is recreated with fresh bounds.
			string[] textdata = new string[data.Length+1];
			System.Array.Copy(data, 0, textdata, 0, data.Length);
			textdata[data.Length] = text;
			data = textdata;
			buttons.Clear();
			InitButtons();
		}
		internal void InitButtons()
		{
			int iLeft = left, iTop = top;
			if(data != null)
			{
				// An empty list gets one button per entry, indexed by position: with width 20 and
				// gap 1, buttons start at iLeft, iLeft+21 and iLeft+42. A filled list is only
				// repositioned, using each button's own width, which an Image may have changed.
				if(buttons.Count == 0)
				{
					for(int i=0; i<data.Length; i++)
					{
						Rectangle rc = new Rectangle(iLeft, iTop, buttonWidth, buttonHeight);
						KeyButton btn = new KeyButton(data[i].ToString(), rc, i);
						iLeft += buttonWidth + space;
						buttons.Add(btn);
					}
				}
				else
				{
					foreach(KeyButton btn in buttons)
					{
						btn.Bounds = new Rectangle(iLeft, iTop, btn.Width, btn.Height);
						iLeft += (btn.Width + space);
					}
				}
			}
		}
		public int Space
		{
			get { return space;}
			set 
			{
				if(space != SIPControl.XFactor(value))
				{
					space = SIPControl.XFactor(value);
					buttons.Clear();
					InitButtons();
				}
			}
		}
		public int ButtonWidth
		{
			get { return buttonWidth;}
			set 
			{
				int newWidth = SIPControl.XFactor(value);
				if(buttonWidth != newWidth)
				{
					buttonWidth = newWidth;
					buttons.Clear();
					InitButtons();
				}
			}
		}
		public int ButtonHeight
		{
			get {return buttonHeight;}
			set
			{
				int newHeight = SIPControl.YFactor(value);
				if(buttonHeight != newHeight)
				{
					buttonHeight = newHeight;
					buttons.Clear();
					InitButtons();
				}
			}
		}
		public ArrayList Buttons
		{
			get {return buttons;}
		}
		public string[] Data
		{
			get{return data;}
			set{data = value;}
		}
		public int Left
		{
			get{return left;}
			set{left = SIPControl.XFactor(value);}
		}
		public int Top
		{
			get{return top;}
			set{top = SIPControl.YFactor(value);}
		}
	}
}
