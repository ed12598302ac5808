/*
 * Sorts a copy of an ArrayList of SystemSizingSolution items with quicksort. Static, shared
 * settings choose the compared field and the order, so set them before calling sort.
 */
using System;
using System.Collections;
namespace quavavia
{
	/// <summary>
	/// An implementation of Quicksort
	/// </summary>
	internal class QuickSort
	{
		private static int m_intSortBy = 0;
		private static int m_intSortOrder = 0;

		public static int SortByField 
		{
				set{m_intSortBy=value;}
		}

		public static int SortOrder
		{
			set{m_intSortOrder=value;}
		}
		public static ArrayList sort(ArrayList array)
		{	
			// Clone is shallow, so the items themselves are shared and only the copy's order
			// changes.
			ArrayList copy = (ArrayList) array.Clone();
			sort(copy,0,copy.Count-1);
			return copy;
		}

		public static void sort(ArrayList array, int start,
			int end)
		{		
			if (end>start)
			{
				// The pivot ends at middle in its final place, so both recursive calls leave it
				// out.
				int middle=partition(array, start, end);
				sort(array, start, middle-1);
				sort(array, middle+1, end);
			}	
		}
		
		protected static int compare(SystemSizingSolution a,
			SystemSizingSolution b)
		{
			return a.compareTo(b,m_intSortBy);
		}	

		protected static int partition(ArrayList array,
			int start,
			int end)
		{		
			int position=start;
			// The first item of the range is the pivot, and position marks the last item moved
			// before it.
			SystemSizingSolution pivot=(SystemSizingSolution)array[position];
			int current;
			// Any order other than 0 or 1 skips both loops, so the pivot stays at start and
			// nothing moves.
			if (m_intSortOrder==0)
				for (current=start+1;current<=end;++current)
				{					
					if (compare(pivot,
						(SystemSizingSolution)array[current])>0)
					{
						++position;
						swap(array,position,current);
					}
				}
			else if (m_intSortOrder==1)
				for (current=start+1;current<=end;++current)
				{					
					if (compare(pivot,
						(SystemSizingSolution)array[current])<0)
					{
						++position;
						swap(array,position,current);
					}
				}
			// Putting the pivot at position places it right after every item the loop moved
			// forward.
			swap(array,start,position);
			return position;
		}
		protected static void swap(ArrayList array,int i,int j)
		{		
			Object tmp=array[i];
			array[i]=array[j];
			array[j]=tmp;
		}
	}
}
