/*
 * Keeps an ordered list of title appearances and hands the chart component given at construction
 * to each title stored through Add or the indexer setter. The parameterless constructor leaves the
 * component null, so no title is given one. Insert and CopyTo work on the list directly and pass
 * no component.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Runtime.CompilerServices;

// UltraChart Resources
using Infragistics.UltraChart.Resources;
using Infragistics.UltraChart.Resources.Appearance;

// UltraChart Core
using Infragistics.UltraChart.Shared.Serializers;

// UltraChart Shared
using Infragistics.UltraChart.Shared.Styles;

namespace Infragistics.UltraChart.Resources.Appearance
{
	#region TitleAppearanceCollection Class
	public class TitleAppearanceCollection : System.Collections.CollectionBase
	{
		private IChartComponent component = null;
		#region Collection Methods
		public TitleAppearanceCollection() : this (null)
		{
		}

		
		public TitleAppearanceCollection(IChartComponent component)
		{
			this.component = component;
		}
		

		#region Add
		public TitleAppearance Add
			(
			TitleAppearance titleApp
				)
				
		{
			// Null titles are still stored. SetComponent runs only when both a title and a
			// component exist.
			if (titleApp != null && component != null)
			{
				titleApp.SetComponent(component);
				
			}
				
			InnerList.Add (titleApp);
			return titleApp;
		}
		
		#endregion // Add
		#region Remove

		public void Remove ( object ob )
		{
			InnerList.Remove ( ob );
		}
		#endregion Remove

		public int Length
		{
			get
			{
				return Count;
			}
		}

		public void Clear()
		{
			InnerList.Clear();
		}

		
	
		#endregion Collection Methods

		#region Collection Indexer
		
		public TitleAppearance this[int index]
		{
			get
			{
				// Out-of-range reads return null rather than throwing; for example, index 3 on a
				// three-item list yields null.
				if (index >= Count || index < 0)
					return null;
					
				return (TitleAppearance) List[index];
			}
			set
			{
				// Out-of-range writes are dropped without error, so this setter never grows the
				// list.
				if (index < Count	 && index >= 0)
				{
					List[index] = value;
					if (component != null)
						((TitleAppearance) List[index]).SetComponent(component);
				}
			}
		}



		#endregion Collection Indexer

		#region Insert
		/// <summary>
		/// Insert method
		/// </summary>

		public virtual void Insert ( int index, TitleAppearance titleApp )
		{
			List.Insert (index, titleApp);
		}

		
		#endregion  Insert	

		#region CopyTo
	
		public virtual void CopyTo ( TitleAppearance[] array, int index )
		{
			List.CopyTo ( array, index );
		}
		#endregion //CopyTo

		#region Remove
		
		public virtual void Remove ( TitleAppearance titleApp )
		{
			// The cast routes the call to the object overload; without it this method would call
			// itself.
			this.Remove ((object)titleApp);
		}

		#endregion
	}
	#endregion // TitleAppearanceCollection	Class
}
