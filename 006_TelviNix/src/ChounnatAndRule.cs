namespace TelviNix {
/// <summary>
/// The ChounnatAndRule class is the implementation of Khmer Refined Order,
/// a combination of a two morphological classifications:
/// Chounnat (consonant) Detail Order
/// Chounnat (consonant) Base Order
/// </summary>
public partial class ChounnatAndRule:SortingEngine {

		/// <summary>
		/// The constructor of the ChounnatAndRule class
		/// </summary>
		public ChounnatAndRule() {
		}
		
		/// <summary>
		/// This method sorts the unicode text.
		/// The output is quick sorted string array.
		/// </summary>
		/// <param name="strArray">
		/// The string array to be sorted.
		/// </param>
		public override void sort (ref string[] strArray)
		{
			// An empty or one-element array gives j <= 0, so quickSort returns at once without
			// comparing anything.
			this.quickSort(ref strArray, 0, strArray.Length-1);
		}
		
		
		/// <summary> This method quick sorts the string array.
		/// </summary>
		/// <param name="strArray">
		/// The string array to be sorted.
		/// </param>
		/// <param name="i">
		/// The first index of the string array.
		/// </param>
		/// <param name="j">
		/// The last index of the string array.
		/// </param>
		private void quickSort (ref string[] strArray, int i, int j)
		{
			int k=0;
			// The smaller side is sorted by recursion and the larger side by this loop. This keeps
			// the recursion depth near log2 of the range length even when a partition is lopsided.
			while (i<j) {
				this.place(ref strArray, i, j, ref k);
				// For example, with i=0, j=9 and the pivot landing at k=3, the right side holds 6
				// elements and the left side holds 3. The left range 0..2 is recursed into, and
				// the loop carries on with 4..9.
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

		/// <summary> This method partitions the part of the string array between
		/// i and j around its first element, using the string collation.
		/// </summary>
		/// <param name="strArray">
		/// The string array to be sorted. 
		/// </param>
		/// <param name="i">
		/// The first index of the string array.
		/// </param>
		/// <param name="j">
		/// The last index of the string array.
		/// </param>
		/// <param name="k">
		/// Receives the final position of the partitioning element.
		/// </param>
		/// <returns>
		/// Always null.
		/// </returns>
		private object place (ref string[] strArray, int i, int j, ref int k)
		{
			int l=0;
			byte colResult;
			string strTemp="";
			// The first element, strArray[i], is the pivot. l scans upward from just after it and
			// k scans downward from j.
			l=i+1;
			k=j;
			while (l<=k) {
				// Only a result of 1 counts as sorting after the pivot. Every element that does is
				// left in place on the right, and number is raised once per comparison.
				while (colEng.collateString(strArray[k], strArray[i])==1) {
					number++;
					k=k-1;
				}
				colResult= colEng.collateString(strArray[l], strArray[i]);
				number++;
				// Results 0 and 2 both count as not after the pivot, so equal elements stay on the
				// left. The bound here is the whole array length, not j.
				while ((colResult==0 | colResult==2) & l<strArray.Length) {
					l=l+1;
					if (l<strArray.Length) {
						colResult= colEng.collateString(strArray[l], strArray[i]);
						number++;
					}
				}//End Inner while
				// The two scans stopped on a pair that is out of order, so swapping them puts each
				// one on its own side.
				if (l<k) {
					strTemp = strArray[l];
					strArray[l] = strArray[k];
					strArray[k] = strTemp;
					l=l+1;
					k=k-1;
				}//End if
			}//End While
			// k now indexes the last element that does not sort after the pivot. Swapping the
			// pivot into k puts it in its final place, which the caller receives through k.
			strTemp = strArray[i];
			strArray[i] = strArray[k];
			strArray[k] = strTemp;
			return null;
		}//Place

		/// <summary> This method invokes the quick sorted method that provides
		/// a normalized collation element result.
		/// </summary>
		/// <param name="strArray">
		/// The string array to be sorted.
		/// </param>
		public override void sortWithNormalisedOutput (ref string[] strArray)
		{
			// The same partition scheme as sort, but each compare goes through the normalising
			// collation.
			this.quickSortWithNormalisedOutput(ref strArray, 0, strArray.Length-1);
		}

		/// <summary>
		/// This method quick sorts the string array with normalized out.
		/// </summary>
		/// <param name="strArray">
		/// The string array to be sorted.
		/// </param>
		/// <param name="i">
		/// The first index of the string array.
		/// </param>
		/// <param name="j">
		/// The last index of the string array.
		/// </param>
		private void quickSortWithNormalisedOutput (ref string[] strArray, int i, int j)
		{
			int k=0;
			while (i<j) {
				this.placeWithNormalisedOutput(ref strArray, i, j, ref k);
				if (j-k>k-i) {
					this.quickSortWithNormalisedOutput(ref strArray, i, k-1);
					i=k+1;
				}
				else {
					this.quickSortWithNormalisedOutput(ref strArray, k+1, j);
					j=k-1;
				}
			}
		}//QuickSortWithNormalisedOutput

		/// <summary>
		/// This method partitions the part of the string array between
		/// i and j around its first element, using the string collation
		/// with normalized output.
		/// </summary>
		/// <param name="strArray">
		/// The string array to be sorted.
		/// </param>
		/// <param name="i">
		/// The first index of the string array.
		/// </param>
		/// <param name="j">
		/// The last index of the string array.
		/// </param>
		/// <param name="k">
		/// Receives the final position of the partitioning element.
		/// </param>
		/// <returns>
		/// Always null.
		/// </returns>
		private object placeWithNormalisedOutput (ref string[] strArray, int i, int j, ref int k)
		{
			int l=0;
			byte colResult;
			string strTemp="";
			l=i+1;
			k=j;
			while (l<=k) {
				// The elements are passed by ref, so the collation engine may replace the stored
				// strings while comparing. The array ends up holding normalised text as well as
				// being in order.
				while (colEng.collateStringWithNormalizedOutput(ref strArray[k], ref strArray[i] )==1) {
					k=k-1;
					number++;
				}
				colResult= colEng.collateStringWithNormalizedOutput(ref strArray[l], ref strArray[i]);
				number++;
				while ((colResult==0 | colResult==2) & l<strArray.Length) {
					l=l+1;
					if (l<strArray.Length) {
						colResult= colEng.collateStringWithNormalizedOutput(ref strArray[l], ref strArray[i]);
						number++;
					}
				}//End Inner while
				if (l<k) {
					strTemp = strArray[l];
					strArray[l] = strArray[k];
					strArray[k] = strTemp;
					l=l+1;
					k=k-1;
				}//End if
			}//End While
			strTemp = strArray[i];
			strArray[i] = strArray[k];
			strArray[k] = strTemp;
			return null;
		}//Place

		/// <summary>
		/// This method invokes the quick sorted method that sorts
		/// multidimensional array.
		/// </summary>
		/// <param name="strArray">
		/// The multidimensional string array to be sorted.
		/// </param>
		/// <param name="colNum">
		/// The column that the string to be sorted is at.
		/// </param>
		/// <param name="rowSize">
		/// The total number of rows.
		/// </param>
		/// <param name="colSize">
		/// The total number of columns.
		/// </param>
		public override void sortMultiDimensionArray(ref string[,] strArray, int colNum, int rowSize, int colSize) {
			// The rows are ordered by the string in column colNum. colNum is narrowed to short
			// before being passed on.
			this.quickSortMultiDimensionArray(ref strArray, 0, rowSize-1, (short)colNum, rowSize, colSize);
		}
		
		private void quickSortMultiDimensionArray(ref string[,] strArray, int i, int j, short colNum, int rowSize, int colSize) {
			int k=0;
			while (i<j) {
				this.placeMultiDimensionArray(ref strArray, i, j, ref k, colNum, rowSize, colSize);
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

		private object placeMultiDimensionArray(ref string[,] strArray, int i, int j, ref int k, int colNum, int rowSize, int colSize) {
			int l=i+1;
			k=j;
			while (l<=k) {
				// Comparisons in the row sorts are not added to number.
				while (colEng.collateString(strArray[k, colNum], strArray[i, colNum])==1) {  //higher
					k=k-1;
				}
				byte colResult= colEng.collateString(strArray[l, colNum], strArray[i, colNum]);
				// The scan is bounded by rowSize, the row count the caller supplies, not by the
				// array's own bounds.
				while ((colResult==0 | colResult==2) & l<rowSize) {
					l=l+1;
					if (l<rowSize) {
						colResult= colEng.collateString(strArray[l, colNum], strArray[i, colNum]);
					}
				}
				if (l<k) {
					// Whole rows are moved, so every column stays with the key it belongs to.
					exchangeRow(ref strArray, l, k, rowSize, colSize);
					l=l+1;
					k=k-1;
				}
			}//End while
			// This places the pivot row in its final position k.
			exchangeRow(ref strArray, i, k, rowSize, colSize);
			return null;
		}//Place

		/// <summary>
		/// Columns 0 to colSize-1 of rows k and l are swapped one cell at a time. colSize must not
		/// exceed the array's second dimension.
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


		/// <summary>
		/// This method invokes the quick sorted method that sorts
		/// multidimensional array and ensures that the output collation element is back within
		/// the normalized range (removing SHIFT_TERTIARY rule from the result).
		/// </summary>
		/// <param name="strArray">
		/// The multidimensional string array to be sorted.
		/// </param>
		/// <param name="colNum">
		/// The column that the string to be sorted is at.
		/// </param>
		/// <param name="rowSize">
		/// The total number of rows.
		/// </param>
		/// <param name="colSize">
		/// The total number of columns.
		/// </param>
		public override void sortMultiDimensionArrayWithNormalizedOutput(ref string[,] strArray, int colNum, int rowSize, int colSize) {
			// The rows are partitioned by placeMultiDimensionArrayWithNormalizedOutput, whose code
			// is declared in another part of this partial class.
			this.quickSortMultiDimensionArrayWithNormalizedOutput(ref strArray, 0, rowSize-1, (short)colNum, rowSize, colSize);
		}
		
		private void quickSortMultiDimensionArrayWithNormalizedOutput(ref string[,] strArray, int i, int j, short colNum, int rowSize, int colSize) {
			int k=0;
			while (i<j) {
				this.placeMultiDimensionArrayWithNormalizedOutput(ref strArray, i, j, ref k, colNum, rowSize, colSize);
				if (j-k>k-i) {
					this.quickSortMultiDimensionArrayWithNormalizedOutput(ref strArray, i, k-1, colNum, rowSize, colSize);
					i=k+1;
				}
				else {
					this.quickSortMultiDimensionArrayWithNormalizedOutput(ref strArray, k+1, j, colNum, rowSize, colSize);
					j=k-1;
				}
			}
		}//QuickSortMultiDimensionArray

}//ChounnatAndRule
}
