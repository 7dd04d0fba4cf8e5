using System;
namespace TelviNix {
	
	/// <summary>
	/// The GeneralRule class is the implementation of the Khmer General Rule.
	/// Thi class inherits the SortingEngine class.
	/// </summary>
	public partial class GeneralRule:SortingEngine {
		
		/// <summary>
		/// The constructor of the GeneralRule
		/// </summary>
		public GeneralRule()
		{
		}
		
		
		/// <summary>
		/// This method sorts an Unicode text that is 
		/// presented in the string array format. This method utilizes
		/// not the normalized class' property.
		/// </summary>
		/// <param name="strArray">
		/// The Unicode text in the String Array format, this param will 
		/// be sorted out in the output.
		/// </param>
		public override void sort(ref string[] strArray) {
			// With an empty array, j is -1, so the loop in quickSort never runs.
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
			// The loop continues on the larger side and the recursion takes the smaller one. This
			// keeps the stack depth logarithmic in the range length.
			while (i<j) {
				this.place(ref strArray, i, j, ref k);
				// For example, with i=0, j=4 and k=1, the right part 2..4 (three elements) is
				// larger than the left part 0..0. The left part is recursed into, then i becomes
				// 2.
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
		/// i and j around its first element, using the General Rule.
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
			// The pivot is strArray[i]. l starts after it and k starts at the end of the range.
			l=i+1;
			k=j;
			while (l<=k) {
				// k keeps moving down past elements that the General Rule places after the pivot,
				// which is a result of 1.
				while (colEng.collateGeneralRule(strArray[k], strArray[i]) == 1) {  //GeneralRule is the method that helps to do the partitioning and sorting of the unicode text.
					number++;
					k=k-1;
				}
				colResult = colEng.collateGeneralRule(strArray[l], strArray[i]);
				number++;
				// Results 0 and 2 both mean not after the pivot, so such elements stay on the
				// left. This scan is bounded by the array length, not by j.
				while ((colResult==0 | colResult==2) & l<strArray.Length) {
					l=l+1;
					if (l<strArray.Length) {
						colResult= colEng.collateGeneralRule(strArray[l], strArray[i]);
						number++;
					}
				}//End Inner while
				// While the scans have not met, the pair they stopped on is on the wrong sides, so
				// it is swapped.
				if (l<k) {
					strTemp = strArray[l];
					strArray[l] = strArray[k];
					strArray[k] = strTemp;
					l=l+1;
					k=k-1;
				}//End if
			}//End While
			// k ends at the last element not after the pivot, and swapping there fixes the pivot's
			// final position.
			strTemp = strArray[i];
			strArray[i] = strArray[k];
			strArray[k] = strTemp;
			return null;
		}//Place
		
		
		/// <summary>
		/// This method sorts an Unicode text that is 
		/// presented in the string array format. This method utilizes
		/// the normalized class' property.
		/// </summary>
		/// <param name="strArray">
		/// The Unicode text in the String Array format, this param will 
		/// be sorted out in the output.
		/// </param>
		public override void sortWithNormalisedOutput(ref string[] strArray) {
			// This uses the same quicksort, but the normalising General Rule compare may rewrite
			// the stored strings.
			this.quickSortWithNormalisedOutput(ref strArray, 0, strArray.Length-1);
		}
		
		
		/// <summary>
		/// This method sorts an Unicode text that is 
		/// presented in the string array format normalizing the ouptut. 
		/// </summary>
		/// <param name="strArray">
		/// The Unicode text in the String Array format, this param will 
		/// be sorted out in the output.
		/// </param>
		/// <param name="i">
		/// The first index.
		/// </param>
		/// <param name="j">
		/// Th last index.
		/// </param>
		private void quickSortWithNormalisedOutput(ref string[] strArray, int i, int j) {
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
		/// i and j around its first element, using the General Rule
		/// with normalized output.
		/// </summary>
		/// <param name="strArray">
		/// The string array that is subject to the quicksort.
		/// </param>
		/// <param name="i">
		/// The first index of the con array.
		/// </param>
		/// <param name="j">
		/// The last index of the con array.
		/// </param>
		/// <param name="k">
		/// Receives the final position of the partitioning element.
		/// </param>
		/// <returns>
		/// Always null.
		/// </returns>
		private object placeWithNormalisedOutput(ref string[] strArray, int i, int j, ref int k) {
			int l=0;
			byte colResult;
			string strTemp="";
			l=i+1;
			k=j;
			while (l<=k) {
				// Elements are passed by ref, so the collation engine can replace them with
				// normalised text while comparing.
				while (colEng.collateGeneralRuleWithNormalisedOutput(ref strArray[k], ref strArray[i])==1) {  //GeneralRule is the method that helps to do the partitioning and sorting of the unicode text.
					number++;
					k=k-1;
				}
				// This comparison is counted in number like every other compare in this method.
				colResult = colEng.collateGeneralRuleWithNormalisedOutput(ref strArray[l], ref strArray[i]);
				number++;
				while ((colResult==0 | colResult==2) & l<strArray.Length) {
					l=l+1;
					if (l<strArray.Length) {
						colResult= colEng.collateGeneralRuleWithNormalisedOutput(ref strArray[l], ref strArray[i]);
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
		/// This method sorts an Unicode text that is 
		/// presented in the multidimensional string array format. This method utilizes
		/// not the normalized class' property.
		/// </summary>
		/// <param name="strArray">
		/// Multidimensional Array.
		/// </param>
		/// <param name="colNum">
		/// The number of the column that the string to be sorted is at.
		/// </param>
		/// <param name="rowSize">
		/// The total row size.
		/// </param>
		/// <param name="colSize">
		/// The total column size.
		/// </param>
		public override void sortMultiDimensionArray(ref string[,] strArray, int colNum, int rowSize, int colSize) {
			// Only rows 0 to rowSize-1 are sorted, keyed on column colNum. colNum is narrowed to
			// short.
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
			// As in the one-dimensional sort, the smaller row range is recursed into and the
			// larger one is looped on.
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
		/// Always null.
		/// </returns>
		private object placeMultiDimensionArray(ref string[,] strArray, int i, int j, ref int k, int colNum, int rowSize, int colSize) {
			int l=i+1;
			k=j;
			while (l<=k) {
				// Compares made while sorting rows are not added to number.
				while (colEng.collateGeneralRule(strArray[k, colNum], strArray[i, colNum])==1) {  //higher
					k=k-1;
				}
				byte colResult= colEng.collateGeneralRule(strArray[l, colNum], strArray[i, colNum]);
				// The scan is bounded by rowSize, not by j.
				while ((colResult==0 | colResult==2) & l<rowSize) {
					l=l+1;
					if (l<rowSize) {
						colResult= colEng.collateGeneralRule(strArray[l, colNum], strArray[i, colNum]);
					}
				}
				if (l<k) {
					// Whole rows are exchanged so that each row's other columns travel with its
					// key.
					exchangeRow(ref strArray, l, k, rowSize, colSize);
					l=l+1;
					k=k-1;
				}
			}//End while
			// The pivot row is moved to row k, its final position.
			exchangeRow(ref strArray, i, k, rowSize, colSize);
			return null;
		}//Place

		/// <summary>
		/// All colSize columns of rows k and l are swapped. colSize must not exceed the second
		/// dimension of the array.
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
		/// This method sorts out the string in the multidimensional array
		/// which has been normalized its output. This method utilizes
		/// the normalized class' property.
		/// </summary>
		/// <param name="strArray">
		/// Multidimensional Array.
		/// </param>
		/// <param name="colNum">
		/// The number of the column that the string to be sorted is at.
		/// </param>
		/// <param name="rowSize">
		/// The total row size.
		/// </param>
		/// <param name="colSize">
		/// The total column size.
		/// </param>
		public override void sortMultiDimensionArrayWithNormalizedOutput(ref string[,] strArray, int colNum, int rowSize, int colSize) {
			// The partition step for this sort is placeMultiDimensionArrayWithNormalizedOutput,
			// declared in another part of this partial class.
			this.quickSortMultiDimensionArrayWithNormalizedOutput(ref strArray, 0, rowSize-1, (short)colNum, rowSize, colSize);
		}
		
		/// <summary>
		/// This method quicksorts the multidimensional array with the
		/// process of normalizing the ouput.
		/// </summary>
		/// <param name="strArray">
		/// The mdimensional array to be quicksorted.
		/// </param>
		/// <param name="i">
		/// The first index of the mdimensional array.
		/// </param>
		/// <param name="j">
		/// The last index of the mdimensional array.
		/// </param>
		/// <param name="colNum">
		/// The column number of the multidimensional array.
		/// </param>
		/// <param name="rowSize">
		/// The row size of the multidimensional array.
		/// </param>
		/// <param name="colSize">
		/// The column size of the multidimensional array.
		/// </param>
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
	}//GeneralRule
}
