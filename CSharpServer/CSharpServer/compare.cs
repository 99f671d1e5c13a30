/*
 * Orders strings with String.Compare, which compares culture-sensitively and is case-aware.
 */
using System;
using System.Collections;
using System.Collections.Generic;

using System.Windows.Forms;


namespace CSharpServer
{
	internal class compare : IComparer<string>
	{
		 public int Compare(string obj1, string obj2)
		{
			return String.Compare(obj1, obj2);
		}




	}


	}
