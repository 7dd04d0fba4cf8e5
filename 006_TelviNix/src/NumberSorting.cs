using System;
namespace TelviNix{
	/// <summary>
	/// This class sorts number.
	/// </summary>
	public class NumberSorting:SortingEngine {
		/// <summary>
		/// The constructor of the class of NumberSorting.
		/// </summary>
		public NumberSorting()
		{
		}

		/// <summary>
		/// Strings are compared with collateNumber in the INUMBER format. An empty array does
		/// nothing, because j starts at -1.
		/// </summary>
		public override void sort(ref string[] strArray) {
			this.quickSort(ref strArray, 0, strArray.Length-1);
		}
		
		
		/// <summary>
		/// This method quick sort the string array.
		/// </summary>
		/// <param name="strArray">
		/// The string Array that is to be quick sorted.
		/// </param>
		/// <param name="i">
		/// First index of the array.
		/// </param>
		/// <param name="j">
		/// Last index of the array.
		/// </param>
		private void quickSort(ref string[] strArray, int i, int j) {
			int k=0;
			// The smaller partition is recursed into and the larger one is looped on, which limits
			// the stack depth.
			while (i<j) {
				this.place(ref strArray, i, j, ref k);
				if (j-k>k-i) {
					this.quickSort(ref strArray, i, k-1);
					i=k+1;
				}
				else {
					this.quickSort(ref strArray, k+1, j);
					j=k-1;
				}
			}
		}//QuickSort
		
		
		/// <summary>
		/// This method partitions the part of the string array between
		/// i and j around its first element, using the number collation.
		/// </summary>
		/// <param name="strArray">
		/// String array to be sorted. Then this param will be returned as 
		/// a sorted array.
		/// </param>
		/// <param name="i">
		/// The first index of the array.
		/// </param>
		/// <param name="j">
		/// The last index of the array.
		/// </param>
		/// <param name="k">
		/// Receives the final position of the partitioning element.
		/// </param>
		/// <returns>
		/// Always null.
		/// </returns>
		private object place(ref string[] strArray, int i, int j, ref int k) {
			int l=0;
			byte colResult;
			string strTemp="";
			// strArray[i] is the pivot for this range.
			l=i+1;
			k=j;
			while (l<=k) {
				// A result of 1 means the value sorts after the pivot, so it stays on the right.
				// Each call is counted in number.
				while (colEng.collateNumber(strArray[k], strArray[i], CalmeLor.FORMAT.INUMBER) == 1) {
					number++;
					k=k-1;
				}
				colResult = colEng.collateNumber(strArray[l], strArray[i], CalmeLor.FORMAT.INUMBER);
				number++;
				// Results 0 and 2 keep an element on the left. The bound here is the full array
				// length.
				while ((colResult==0 | colResult==2) & l<strArray.Length) {
					l=l+1;
					if (l<strArray.Length) {
						colResult= colEng.collateNumber(strArray[l], strArray[i], CalmeLor.FORMAT.INUMBER);
						number++;
					}
				}//End Inner while
				// The out-of-order pair is swapped only while l is still below k.
				if (l<k) {
					strTemp = strArray[l];
					strArray[l] = strArray[k];
					strArray[k] = strTemp;
					l=l+1;
					k=k-1;
				}//End if
			}//End While
			// The pivot is placed at k, its final index, and the caller reads that position
			// through k.
			strTemp = strArray[i];
			strArray[i] = strArray[k];
			strArray[k] = strTemp;
			return null;
		}//Place

		/// <summary>
		/// colNum is cast to short, and rows 0 to rowSize-1 are sorted by that column.
		/// </summary>
		public override void sortMultiDimensionArray(ref string[,] strArray, int colNum, int rowSize, int colSize) {
			this.quickSortMultiDimensionArray(ref strArray, 0, rowSize-1, (short)colNum, rowSize, colSize);
		}
		
		/// <summary>
		/// This method quick sort the multidimensional array.
		/// </summary>
		/// <param name="strArray">
		/// multidimensional array to be sorted.
		/// </param>
		/// <param name="i">
		/// First index.
		/// </param>
		/// <param name="j">
		/// Last index.
		/// </param>
		/// <param name="colNum">
		/// Which column is the string subjected to the sorting being.
		/// </param>
		/// <param name="rowSize">
		/// Row size of the multidimensional array.
		/// </param>
		/// <param name="colSize">
		/// Column size of the multidimensional array.
		/// </param>
		private void quickSortMultiDimensionArray(ref string[,] strArray, int i, int j, short colNum, int rowSize, int colSize) {
			int k=0;
			while (i<j) {
				if (!this.placeMultiDimensionArray(ref strArray, i, j, ref k, colNum, rowSize, colSize)) return;
				if (j-k>k-i) {
					this.quickSortMultiDimensionArray(ref strArray, i, k-1, colNum, rowSize, colSize);
					i=k+1;
				}
				else {
					this.quickSortMultiDimensionArray(ref strArray, k+1, j, colNum, rowSize, colSize);
					j=k-1;
				}
			}
		}//QuickSortMultiDimensionArray
		
		/// <summary>
		/// The specification of the inner method of the quicksort method of multidimensional array.
		/// </summary>
		/// <param name="strArray">
		/// The multidimensional array to be sorted.
		/// </param>
		/// <param name="i">
		/// The first row index.
		/// </param>
		/// <param name="j">
		/// The last row index.
		/// </param>
		/// <param name="k">
		/// Receives the final row of the partitioning element.
		/// </param>
		/// <param name="colNum">
		/// The column number in which the string subjected to the sorting is on.
		/// </param>
		/// <param name="rowSize">
		/// Row size of the multidimensional array.
		/// </param>
		/// <param name="colSize">
		/// Column size of the multidimensional array.
		/// </param>
		/// <returns>
		/// False if a compared value is not a number, otherwise true.
		/// </returns>
		private bool placeMultiDimensionArray(ref string[,] strArray, int i, int j, ref int k, int colNum, int rowSize, int colSize) {
			int l=i+1;
			k=j;
			byte colResult;
			while (l<=k) {
				// colResult keeps the last compare result, which is the one that ended the loop,
				// so that it can be checked for Not_Number below.
				while ((colResult= colEng.collateNumber(strArray[k, colNum], strArray[i, colNum], CalmeLor.FORMAT.INUMBER))==1) {  //higher
					k=k-1;
				}
				// When a compared value is not a number, the method returns false at once and the
				// rows may be left only partly partitioned.
				if(colResult==(byte)CalmeLor.ERROR_RETURN.Not_Number) return false;
				colResult= colEng.collateNumber(strArray[l, colNum], strArray[i, colNum], CalmeLor.FORMAT.INUMBER);
				if(colResult==(byte)CalmeLor.ERROR_RETURN.Not_Number) return false;
				// Results 0 and 2 both keep a row on the pivot's left side. The scan is bounded by
				// rowSize.
				while ((colResult==0 | colResult==2) & l<rowSize) {
					l=l+1;
					if (l<rowSize) {
						colResult= colEng.collateNumber(strArray[l, colNum], strArray[i, colNum], CalmeLor.FORMAT.INUMBER);
						if(colResult==(byte)CalmeLor.ERROR_RETURN.Not_Number) return false;
					}
				}
				if (l<k) {
					// Whole rows are swapped so all columns stay with their key.
					exchangeRow(ref strArray, l, k, rowSize, colSize);
					l=l+1;
					k=k-1;
				}
			}//End while
			// The pivot row goes to row k. Reaching this point means every compared value was a
			// number.
			exchangeRow(ref strArray, i, k, rowSize, colSize);
			return true;
		}//Place

		/// <summary>
		/// Columns 0 to colSize-1 of rows k and l are exchanged.
		/// </summary>
		private object exchangeRow(ref string[,] strArray, int k, int l, int rowSize, int colSize) {
			int i=0;
			for (i=0; i<=colSize-1; i++) {
				string strTemp = strArray[k, i];
				strArray[k, i] = strArray[l, i];
				strArray[l, i] = strTemp;
			}
			return null;
		}//Exchange
	}
}
