/*
 * Draws a soft keyboard of KeyButton objects, grouped in the ButtonRow entries held in Rows, and
 * turns taps on them into ButtonClick events. A mouse-down hit-tests the rows, marks the button
 * Selected and redraws it pressed at once. Mouse-up clears Selected and redraws it normal, and
 * Click or DoubleClick then reports the button that went down. OnPaint draws each button from its
 * Selected flag, so full repaints match the direct redraws.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace NorleRio
{
	public delegate void ButtonClickEventHandler(object sender, ButtonClickEventArgs e);

	public class ButtonClickEventArgs : EventArgs
	{
		private KeyButton button;
		
		public ButtonClickEventArgs(KeyButton button)
		{
			this.button = button;
		}

		public KeyButton Button
		{
			get
			{
				return button;
			}
		}
	}

	public class SIPControl : System.Windows.Forms.Control
	{
		private ButtonClickEventHandler h;
		private Pen blackPen;
		private Graphics gxOff;
		private Bitmap bmpOff;
		private ArrayList buttonArray;
		private ArrayList rows;
		/// <summary>
		/// Button found by the last mouse-down, or null when the press hit no button. Mouse-up
		/// leaves it set, so the click overrides can still read it.
		/// </summary>
		private KeyButton activeButton;
		
		/// <summary>
		/// Add and remove are Synchronized, so they run under a lock on the instance and only one
		/// caller at a time combines into h.
		/// </summary>
		public event ButtonClickEventHandler ButtonClick
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add
			{
				h += value;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove
			{
				h -= value;
			}
		}

		public SIPControl()
		{
			this.Font = new Font("Tahoma", 10, FontStyle.Bold);

			blackPen = new Pen(Color.Black);
			buttonArray = new ArrayList();
			rows = new ArrayList();

			base.BackColor = SystemColors.Control;
            base.ForeColor = SystemColors.ControlText;
		}

		public System.Collections.ArrayList Rows
		{
			get
			{
				return rows;
			}
		}

		/// <summary>
		/// An unselected button is drawn with its Image, or ForeColor on BackColor if it has none.
		/// A selected one is drawn with ImageDown, or white text on black if it has none.
		/// </summary>
		protected override void OnPaint(PaintEventArgs e)
		{
			gxOff = e.Graphics;
			gxOff.Clear(SystemColors.Control);

			foreach(ButtonRow row in rows)
			{
				foreach(KeyButton button in row.Buttons)
				{
					if(!button.Selected)
					{
						if(button.Image == null){
							DrawButton(button.Text, gxOff, button.Bounds, ForeColor, BackColor);
						}
						else{
							DrawButton(button.Text, gxOff, button.Bounds, ForeColor, button.Image);
						}
					}
					else{
						if(button.ImageDown == null){
							DrawButton(button.Text, gxOff, button.Bounds, Color.White, Color.Black);
						}
						else{
							DrawButton(button.Text, gxOff, button.Bounds, ForeColor, button.ImageDown);
						}
					}
				}
			}
		}

		/// <summary>
		/// Scales a value laid out for a 240-pixel-wide screen to the primary screen's width,
		/// truncating. On a 480-pixel-wide screen XFactor(10) gives 20 and FactorX(20) gives 10;
		/// the Y pair does the same against a 320-pixel height.
		/// </summary>
		public static int XFactor(int x)
		{
			double f = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width / 240.0;
			return (int) (f * x);
		}

		public static int YFactor(int y)
		{
			double f = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height / 320.0;
			return (int) (f * y);
		}

		public static int FactorX(int x)
		{
			double f = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width / 240.0;
			return (int) (x / f);
		}

		public static int FactorY(int y)
		{
			double f = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height / 320.0;
			return (int) (y / f);
		}
		
		/// <summary>
		/// Left empty so no background is erased before OnPaint, which clears the whole surface
		/// itself.
		/// </summary>
		protected override void OnPaintBackground(PaintEventArgs e)
		{
		}

		/// <summary>
		/// Draws the pressed look straight onto a new Graphics rather than invalidating. Selected
		/// is set first so that any later OnPaint draws the same state.
		/// </summary>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown (e);

			activeButton = HitTest(e.X, e.Y);
			if(activeButton != null){
				activeButton.Selected = true;
				Graphics gx = CreateGraphics();
				{
					if(activeButton.ImageDown == null){
						DrawButton(activeButton.Text, gx, activeButton.Bounds, Color.White, Color.Black);
					}
					else{
						DrawButton(activeButton.Text, gx, activeButton.Bounds, ForeColor, activeButton.ImageDown);
					}
				}
				gx.Dispose();
			}
		}

		/// <summary>
		/// Neither override calls the base method, so the control's own Click and DoubleClick
		/// events are not raised. Only ButtonClick reports the tap.
		/// </summary>
		protected override void OnDoubleClick(EventArgs e)
		{
			if(activeButton != null) 
				OnButtonClick(this, new ButtonClickEventArgs(activeButton));
		}

		protected override void OnClick(EventArgs e)
		{
			if(activeButton != null) 
				OnButtonClick(this, new ButtonClickEventArgs(activeButton));
		}

		protected override void OnMouseUp(MouseEventArgs e)
		{
			base.OnMouseUp (e);

			if(activeButton != null){
				activeButton.Selected = false;
				Graphics gx = CreateGraphics();
				{
					if(activeButton.Image == null){
						DrawButton(activeButton.Text, gx, activeButton.Bounds, ForeColor, BackColor);
					}
					else{
						DrawButton(activeButton.Text, gx, activeButton.Bounds, ForeColor, activeButton.Image);
					}
				}
				gx.Dispose();
			}
		}

		/// <summary>
		/// A zero width or height is skipped because a Bitmap cannot have a zero dimension.
		/// </summary>
		protected override void OnResize(EventArgs e)
		{
			if(Width > 0 && Height > 0){
				if(gxOff != null) gxOff.Dispose();
				if(bmpOff != null) bmpOff.Dispose();
				bmpOff = new Bitmap(Width, Height);
				gxOff = Graphics.FromImage(bmpOff);
			}
			base.OnResize (e);
		}

		protected override void OnParentChanged(EventArgs e)
		{
			base.OnParentChanged (e);
			if(Parent != null){
				foreach(ButtonRow row in rows){
					row.InitButtons();
				}
			}
		}

		/// <summary>
		/// Declared with new, so only calls made through a SIPControl reference run InitButtons on
		/// every row before the repaint.
		/// </summary>
		public new void Refresh()
		{
			foreach(ButtonRow row in rows){
				row.InitButtons();
			}
			base.Refresh ();
		}

		protected virtual void OnButtonClick(object sender, ButtonClickEventArgs e)
		{
			if(h != null) 
				h(sender, e);
		}

		/// <summary>
		/// Returns the first button, in row order and then button order, whose Bounds contains the
		/// point, or null. The inner break only leaves the button loop, so the check after it stops
		/// the row loop.
		/// </summary>
		private KeyButton HitTest(int X, int Y)
		{
			KeyButton hitTestButton = null;
			foreach(ButtonRow row in rows){
				foreach(KeyButton button in row.Buttons){
					if(button.Bounds.Contains(X,Y))
					{
						hitTestButton = button;
						break;
					}
				}
				if(hitTestButton != null)
					break;
			}
			return hitTestButton;
		}

		private void DrawButton(string text, Graphics gx, Rectangle rc, Color foreColor, Image image)
		{
			Brush foreBrush = new SolidBrush(foreColor);
			Rectangle rcImage = new Rectangle(0,0,image.Width,image.Height);

			gx.DrawImage(image, rc, rcImage, GraphicsUnit.Pixel);

			SizeF textSize = gx.MeasureString(text, Font);
			// The cast applies before the halving. With rc.Left 10, width 40 and text width 21.5
			// this gives 10 + 18/2 = 19.
			int tx = rc.Left + (int) (rc.Width-textSize.Width)/2;
			int ty = rc.Top + (int) (rc.Height-textSize.Height)/2;

			gx.DrawString(text, Font, foreBrush, tx, ty);

			foreBrush.Dispose();
		}

		private void DrawButton(string text, Graphics gx, Rectangle rc, Color foreColor, Color backColor)
		{
			Brush backBrush = new SolidBrush(backColor);
			Brush foreBrush = new SolidBrush(foreColor);

			gx.FillRectangle(backBrush, rc);

			SizeF textSize = gx.MeasureString(text, Font);
			int tx = rc.Left + (int) (rc.Width-textSize.Width)/2;
			int ty = rc.Top + (int) (rc.Height-textSize.Height)/2;
		
			gx.DrawString(text, Font, foreBrush, tx, ty);

			gx.DrawRectangle(blackPen, rc);

			backBrush.Dispose();
			foreBrush.Dispose();
		}
	}
}
