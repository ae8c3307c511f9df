/*
 * Holds one on-screen key: its text, its index in the row, a selection flag, two images, and a
 * position and size that Bounds reads and writes as a rectangle.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace NorleRio
{
	public class KeyButton
	{
		Rectangle bounds;
		bool selected;
		string text;
		int left;
		int top;
		int width;
		int height;
		int index;
		Image image;
		Image imageDown;
		
		public KeyButton(string text, Rectangle rc, int index)
		{
			selected = false;
			Bounds = rc;
			this.text = text;
			this.index = index;
		}
		public int Index
		{
			get{return index;}
		}
		public Image Image
		{
			get{return image;}
			set
			{
				image = value;
				if(image != null)
				{
					// A non-null image replaces the size with its scaled pixel size but keeps the
					// position. A null image keeps the old size.
					width = SIPControl.XFactor(image.Width);
					height = SIPControl.YFactor(image.Height);
				}
			}
		}
		public Image ImageDown
		{
			get{return imageDown;}
			set{imageDown = value;}
		}
		public int Top
		{
			get{return top;}
			set{top = value;}
		}
		public int Left
		{
			get{return left;}
			set{left = value;}
		}
		public int Width
		{
			get{return width;}
			set{width = value;}
		}
		public int Height
		{
			get{return height;}
			set{height = value;}
		}
		public Rectangle Bounds
		{
			// Built from the separate fields, not the stored bounds field, so changes made through
			// Image or the Left/Top/Width/Height setters show through.
			get{return new Rectangle(left, top, width, height);}
			set
			{
				bounds = value;
				// An empty rectangle is stored but leaves position and size unchanged.
				if(bounds != Rectangle.Empty)
				{
					left = bounds.Left;
					top = bounds.Top;
					width = bounds.Width;
					height = bounds.Height;
				}
			}
		}
		public string Text
		{
			get{return text;}
			set{text = value;}
		}
		public bool Selected
		{
			get{return selected;}
			set{selected = value;}
		}
	}
}
