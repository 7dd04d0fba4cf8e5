namespace TelviNix {
	/// <summary>
	/// The chounnatRule class is the implementaion of the consonant
	/// root morphology. It uses Chounnat Detail Order
	/// </summary>
	public partial class chounnatRule:SortingEngine {
		
		/// <summary>
		/// The constructor of the chounnatRule class
		/// </summary>
		public chounnatRule() {
		}
		
		
		/// <summary>
		/// This method sorts the string array using the Chounnat Detail Order
		/// and utilizes the default exit and enter range.
		/// </summary>
		/// <param name="strArray">
		/// The string array to be sorted.
		/// </param>
		public override void sort (ref string[] strArray)
		{
			// An empty or one-element array leaves j <= 0, so nothing is compared.
			this.quickSort(ref strArray, 0, strArray.Length-1);
		}

		/// <summary>
		/// This method quick sorts the string array.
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
			// The smaller part is recursed into and the larger part is handled by looping. This
			// bounds the stack depth at about log2 n.
			while (i<j) {
				this.place(ref strArray, i, j, ref k);
				// For example, with i=2, j=7 and k=6, the left part 2..5 is larger. The right part
				// 7..7 is recursed into, and the loop continues with j=5.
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
		/// i and j around its first element, using the Chounnat Detail Order.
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
			// strArray[i] is the pivot, so the upward scan starts one place after it.
			l=i+1;
			k=j;
			while (l<=k) {
				// Only a result of 1 from the Chounnat compare, meaning after the pivot, moves k
				// down. Each call is counted in number.
				while (colEng.collateChounnatRule(strArray[k], strArray[i])==1) {
					number++;
					k=k-1;
				}
				colResult= colEng.collateChounnatRule(strArray[l], strArray[i]);
				number++;
				// Results 0 and 2 both keep an element on the pivot's left side. The upper bound
				// is the array length, not j.
				while ((colResult==0 | colResult==2) & l<strArray.Length) {
					l=l+1;
					if (l<strArray.Length) {
						colResult= colEng.collateChounnatRule(strArray[l], strArray[i]);
						number++;
					}
				}//End Inner while
				// This swap is made only while the scans have not crossed. After it, both scans
				// step past the swapped pair.
				if (l<k) {
					strTemp = strArray[l];
					strArray[l] = strArray[k];
					strArray[k] = strTemp;
					l=l+1;
					k=k-1;
				}//End if
			}//End While
			// After the scans cross, k is the last slot that does not sort after the pivot, so the
			// pivot is moved there.
			strTemp = strArray[i];
			strArray[i] = strArray[k];
			strArray[k] = strTemp;
			return null;
		}//Place

		/// <summary>
		/// This method sorts the string array using the Chounnat Detail Order
		/// and utilizes the default exit and enter range that has been normalized.
		/// </summary>
		/// <param name="strArray">
		/// The string array to be sorted.
		/// </param>
		public override void sortWithNormalisedOutput (ref string[] strArray)
		{
			this.quickSortWithNormalisedOutput(ref strArray, 0, strArray.Length-1);
		}

		/// <summary>
		/// This method quick sorts the string array with normalized output.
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
		/// i and j around its first element, using the Chounnat Detail Order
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
				// The strings are passed by ref so the normalising compare can rewrite them in the
				// array.
				while (colEng.collateChounnatRuleWithNormalisedOutput(ref strArray[k], ref strArray[i])==1) {
					number++;
					k=k-1;
				}
				colResult= colEng.collateChounnatRuleWithNormalisedOutput(ref strArray[l], ref strArray[i]);
				number++;
				while ((colResult==0 | colResult==2) & l<strArray.Length) {
					l=l+1;
					if (l<strArray.Length) {
						colResult= colEng.collateChounnatRuleWithNormalisedOutput(ref strArray[l], ref strArray[i]);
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
		/// This method invokes the multidimensional quick sorted method.
		/// However, it utilizes only the Chounnat Detail Order range.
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
			// rowSize gives the number of rows to sort, starting at row 0. colNum is cast to
			// short.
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
				// Row comparisons are not counted in number.
				while (colEng.collateChounnatRule(strArray[k, colNum], strArray[i, colNum])==1) {  //higher
					k=k-1;
				}
				byte colResult= colEng.collateChounnatRule(strArray[l, colNum], strArray[i, colNum]);
				// The scan stops at rowSize rather than j.
				while ((colResult==0 | colResult==2) & l<rowSize) {
					l=l+1;
					if (l<rowSize) {
						colResult= colEng.collateChounnatRule(strArray[l, colNum], strArray[i, colNum]);
					}
				}
				if (l<k) {
					// Full rows are swapped so all columns stay aligned with their key.
					exchangeRow(ref strArray, l, k, rowSize, colSize);
					l=l+1;
					k=k-1;
				}
			}//End while
			// The pivot row moves into its final slot k.
			exchangeRow(ref strArray, i, k, rowSize, colSize);
			return null;
		}//Place

		/// <summary>
		/// Every column from 0 to colSize-1 of the two rows is exchanged. colSize must fit within
		/// the array's second dimension.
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
		/// This method invokes the multidimensional quick sorted method.
		/// However, it utilizes only the Chounnat Detail Order range.
		/// Also, it normalizes the output ensuring that SHIFT_TERTIARY
		/// element is removed from the output and the ouput value is
		/// back within the Chounnat Detail Order.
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
			// The partition step used here is placeMultiDimensionArrayWithNormalizedOutput, which
			// is defined in another part of this partial class.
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
	}//chounnatRule
}
