using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace ActivityViews
{
	public class ProgressIndicator : System.Windows.Forms.UserControl
	{
		private int nMinimum;
		private int nValue;
		private bool vlimitreached=false;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;
		private int nMaximum=100;
		private System.Drawing.Color qclr=System.Drawing.Color.Blue;
		private string qtext=string.Empty;
		private System.Drawing.Font f=new Font("Comic Sans MS",6,System.Drawing.FontStyle.Bold);	
		public ProgressIndicator()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}
		protected override void OnResize(System.EventArgs e)
		{
			this.Invalidate();
		}
		protected override void OnPaint(PaintEventArgs e)
		{
			Graphics graphics = e.Graphics;
			SolidBrush br=new SolidBrush(qclr);
			float nPercent = ((float)nValue- (float)nMinimum)/((float)nMaximum-(float)nMinimum);
			Rectangle rect=this.ClientRectangle;
			rect.Width  = (int)(rect.Width*nPercent); 
			graphics.FillRectangle(br,rect);
			if (vlimitreached)
			{
				writelimitreachedtextcenter(graphics,f);
			}
			DrawPanel(graphics);
			br.Dispose();
			graphics.Dispose();
		}
		public int Minimum
		{
			get 
			{
				return nMinimum;
			}
			set
			{
				if(value < 0)
				{
					nMinimum =0;
				}
				else
				{
					if(value > nMaximum)
					{
						nMaximum = value;
					}
					nMinimum = value;
				}
				if(nValue < nMinimum)
				{
					nValue = nMinimum ;
				}
				Invalidate();
			}
		}
		public int Maximum
		{
			get 
			{
				return nMaximum;
			}
			set
			{
				if(value<nMinimum)
				{
					nMinimum=value;
				}
				nMaximum=value;
				if(nValue>nMaximum)
				{
					nValue=nMaximum;
				}
				Invalidate();
			}
		}
		public int Value
		{
			get 
			{
				return nValue;
			}
			set
			{
				int nOldValue = nValue;
				if(value < nMinimum)
				{
					nValue = nMinimum;
				}
				else if(value > nMaximum)
				{
					nValue = nMaximum;
				}
				else
				{
					nValue = value;
				}
				float nPercent;
				Rectangle rect= this.ClientRectangle;
				Rectangle oldValueRect= this.ClientRectangle;
				nPercent = (float)(nValue- nMinimum)/(float)(nMaximum- nMinimum);
				rect.Width  = (int)(rect.Width*nPercent);
				nPercent = (float)(nOldValue- nMinimum)/(float)(nMaximum- nMinimum);
				oldValueRect.Width = (int)(oldValueRect.Width*nPercent);
				Rectangle rectInvalidate =new Rectangle();		
				if(rect.Width > oldValueRect.Width)
				{
					rectInvalidate.X = oldValueRect.Size.Width;
					rectInvalidate.Width = rect.Width - oldValueRect.Width;
				}
				else
				{
					rectInvalidate.X = rect.Size.Width;
					rectInvalidate.Width = oldValueRect.Width - rect.Width;
				}
				rectInvalidate.Height = this.Height;
				this.Invalidate(rectInvalidate);
			}
		}
		public bool ShowLimit
		{
			get 
			{
				return vlimitreached;
			}
			set
			{
				vlimitreached=value;
				this.Invalidate();
			}
		}
		public  System.Drawing.Font LabelFont
		{
			get 
			{
				return f;
			}
			set
			{
				f=value;
				this.Invalidate();
			}
		}
		public System.Drawing.Color BarColor
		{ 
			get  
			{ 
				return this.qclr; 
			}
			set 
			{ 
				this.qclr = value;
				this.Invalidate();
			}  
		}
		private void DrawPanel(Graphics graphics)
		{
			int borderWidth = (int)System.Drawing.Pens.White.Width;
			graphics.DrawLine(System.Drawing.Pens.DarkGray,new Point(ClientRectangle.Left,ClientRectangle.Top),new Point(ClientRectangle.Width -borderWidth,ClientRectangle.Top));
			graphics.DrawLine(System.Drawing.Pens.DarkGray,new Point(ClientRectangle.Left,ClientRectangle.Top),new Point(ClientRectangle.Left,ClientRectangle.Height - borderWidth));
			graphics.DrawLine(System.Drawing.Pens.White,new Point(ClientRectangle.Left, ClientRectangle.Height - borderWidth),new Point(ClientRectangle.Width - borderWidth,ClientRectangle.Height - borderWidth));
			graphics.DrawLine(System.Drawing.Pens.White,new Point(ClientRectangle.Width - borderWidth,ClientRectangle.Top),new Point(ClientRectangle.Width - borderWidth, ClientRectangle.Height-borderWidth));
		}
		private void writelimitreachedtextcenter(Graphics gr,System.Drawing.Font f)
		{
			double x;double y;
			Rectangle rect=this.ClientRectangle;
			x=rect.Width/2;
			y=this.ClientRectangle.Height/2-f.Height/2;
			StringFormat sf=new StringFormat();
			sf.Alignment=StringAlignment.Center;
			SolidBrush brush=new SolidBrush(Color.Black);
			gr.DrawString("Limit Reached",f,brush,new PointF((float)x,(float)y),sf);
		}
		
		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.SuspendLayout();
			// 
			// DataIndicator
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Name = "DataIndicator";
			this.ResumeLayout(false);
		}
		#endregion
	}
}
