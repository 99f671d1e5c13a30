/*
 * Maps one record from the BtLib Record type onto an object with typed properties, and writes it
 * back again. SetRecordValues copies 38 named columns out of the Record as text. The properties
 * turn that text into int or double on every read and store new values as text. Save converts the
 * text back and writes it into the same Record object, then returns that object. The member names
 * of the nested kafanrKeys enum are the keys used on the Record. The usual order is to construct
 * with a Record, read or set properties, then call Save.
 */
using BtLib;
using System;

namespace BtrvPsqlClasses
{
	/// <summary>
	/// This class provides access to the database table 
	/// </summary>
	public class clskafanrsql
	{
		#region Class data

		private bool _error = false;
		private string _errortext = "";
		/// <summary>
		/// The Record that was last passed in. Save writes into this same object and returns it, so
		/// the caller who supplied it shares it. It is null when the constructor was given null,
		/// and then Save throws NullReferenceException on its first write.
		/// </summary>
		private Record _rec = null;

		/// <summary>
		/// Each column is kept as the text that the Record value's ToString produced, not as a
		/// number. Conversion happens only in the getters and in Save. A field stays null until
		/// SetRecordValues reaches it. Int32.Parse throws ArgumentNullException on null, so the
		/// integer getters and Save fail on a field that was never read.
		/// </summary>
		private string _fanrkey;
		private string _fanrbonr;
		private string _fanrrenrstandard;
		private string _fanrlfnr;
		private string _fanrrenrbetrag;
		private string _fanrrenrabbetrag;
		private string _fanrrenrfassung;
		private string _fanrrenrstandbetr1;
		private string _fanrrenrstandbetr2;
		private string _fanrrenrstandbetr3;
		private string _fanrrenrstandbetr4;
		private string _fanrrenrstandbetr5;
		private string _fanrrenrstandbetr6;
		private string _fanrrenrstandbetr7;
		private string _fanrrenrstandbetr8;
		private string _fanrrenrstandbetr9;
		private string _fanrrenrstandbetr10;
		private string _fanrrenrstandbetr11;
		private string _fanrrenrstandbetr12;
		private string _fanrrenrstandbetr13;
		private string _fanrrenrstandbetr14;
		private string _fanrrenrstandbetr15;
		private string _fanrrenrstandbetr16;
		private string _fanrrenrstandbetr17;
		private string _fanrrenrstandbetr18;
		private string _fanrrenrstandbetr19;
		private string _fanrrenrstandbetr20;
		private string _fanrrenrstandbetr21;
		private string _fanrrenrstandbetr22;
		private string _fanrrenrstandbetr23;
		private string _fanrrenrstandbetr24;
		private string _fanrrenrstandbetr25;
		private string _fanrrenrstandbetr26;
		private string _fanrrenrstandbetr27;
		private string _fanrrenrstandbetr28;
		private string _fanrrenrstandbetr29;
		private string _fanrrenrstandbetr30;
		private string _fanrbontinr;

		#endregion

		#region Public Properties

		/// <summary>
		/// The getter trims, but the setter and Save use the stored text as it is. A key read as
		/// "AB  " therefore reads back as "AB" but is written back by Save as "AB  ". A null key
		/// makes the getter throw NullReferenceException.
		/// </summary>
		public string fanrkey
		{
			get { return _fanrkey.Trim(); }
			set { _fanrkey = value; }
		}

		/// <summary>
		/// Integer properties parse the stored text on every get with Int32.Parse in the current
		/// culture. " 42 " gives 42, while "4.5", an empty string or a value outside the Int32
		/// range throws. The setter stores value.ToString(), so a value set here parses back
		/// unchanged under the same culture.
		/// </summary>
		public int fanrbonr
		{
			get { return Int32.Parse(_fanrbonr); }
			set { _fanrbonr = value.ToString(); }
		}

		public int fanrrenrstandard
		{
			get { return Int32.Parse(_fanrrenrstandard); }
			set { _fanrrenrstandard = value.ToString(); }
		}

		public int fanrlfnr
		{
			get { return Int32.Parse(_fanrlfnr); }
			set { _fanrlfnr = value.ToString(); }
		}

  		/// <summary>
  		/// The amount is the one column that is not an integer. Reading goes through
  		/// clsHelp.GetDouble with 0 as its second argument instead of Int32.Parse. Setting stores
  		/// double.ToString() in the current culture. Save passes this text through GetDouble and
  		/// then GetDoubleString, so the Record receives a string for this column, not a number.
  		/// </summary>
  		public double fanrrenrbetrag
		{
			get 
			{ 
				return clsHelp.GetDouble(_fanrrenrbetrag,0);
			}
			set 
			{ _fanrrenrbetrag = value.ToString(); }
		}

		public int fanrrenrabbetrag
		{
			get { return Int32.Parse(_fanrrenrabbetrag); }
			set { _fanrrenrabbetrag = value.ToString(); }
		}

		public int fanrrenrfassung
		{
			get { return Int32.Parse(_fanrrenrfassung); }
			set { _fanrrenrfassung = value.ToString(); }
		}

		/// <summary>
		/// The numbered slots 1 to 30 all follow one pattern, and each has its own string field and
		/// the enum member with the same number. For a slot to be read and written it needs a
		/// field, a property, an enum member, a line in SetRecordValues and a line in Save.
		/// </summary>
		public int fanrrenrstandbetr1
		{
			get { return Int32.Parse(_fanrrenrstandbetr1); }
			set { _fanrrenrstandbetr1 = value.ToString(); }
		}

		public int fanrrenrstandbetr2
		{
			get { return Int32.Parse(_fanrrenrstandbetr2); }
			set { _fanrrenrstandbetr2 = value.ToString(); }
		}

		public int fanrrenrstandbetr3
		{
			get { return Int32.Parse(_fanrrenrstandbetr3); }
			set { _fanrrenrstandbetr3 = value.ToString(); }
		}

		public int fanrrenrstandbetr4
		{
			get { return Int32.Parse(_fanrrenrstandbetr4); }
			set { _fanrrenrstandbetr4 = value.ToString(); }
		}

		public int fanrrenrstandbetr5
		{
			get { return Int32.Parse(_fanrrenrstandbetr5); }
			set { _fanrrenrstandbetr5 = value.ToString(); }
		}

		public int fanrrenrstandbetr6
		{
			get { return Int32.Parse(_fanrrenrstandbetr6); }
			set { _fanrrenrstandbetr6 = value.ToString(); }
		}

		public int fanrrenrstandbetr7
		{
			get { return Int32.Parse(_fanrrenrstandbetr7); }
			set { _fanrrenrstandbetr7 = value.ToString(); }
		}

		public int fanrrenrstandbetr8
		{
			get { return Int32.Parse(_fanrrenrstandbetr8); }
			set { _fanrrenrstandbetr8 = value.ToString(); }
		}

		public int fanrrenrstandbetr9
		{
			get { return Int32.Parse(_fanrrenrstandbetr9); }
			set { _fanrrenrstandbetr9 = value.ToString(); }
		}

		public int fanrrenrstandbetr10
		{
			get { return Int32.Parse(_fanrrenrstandbetr10); }
			set { _fanrrenrstandbetr10 = value.ToString(); }
		}

		public int fanrrenrstandbetr11
		{
			get { return Int32.Parse(_fanrrenrstandbetr11); }
			set { _fanrrenrstandbetr11 = value.ToString(); }
		}

		public int fanrrenrstandbetr12
		{
			get { return Int32.Parse(_fanrrenrstandbetr12); }
			set { _fanrrenrstandbetr12 = value.ToString(); }
		}

		public int fanrrenrstandbetr13
		{
			get { return Int32.Parse(_fanrrenrstandbetr13); }
			set { _fanrrenrstandbetr13 = value.ToString(); }
		}

		public int fanrrenrstandbetr14
		{
			get { return Int32.Parse(_fanrrenrstandbetr14); }
			set { _fanrrenrstandbetr14 = value.ToString(); }
		}

		public int fanrrenrstandbetr15
		{
			get { return Int32.Parse(_fanrrenrstandbetr15); }
			set { _fanrrenrstandbetr15 = value.ToString(); }
		}

		public int fanrrenrstandbetr16
		{
			get { return Int32.Parse(_fanrrenrstandbetr16); }
			set { _fanrrenrstandbetr16 = value.ToString(); }
		}

		public int fanrrenrstandbetr17
		{
			get { return Int32.Parse(_fanrrenrstandbetr17); }
			set { _fanrrenrstandbetr17 = value.ToString(); }
		}

		public int fanrrenrstandbetr18
		{
			get { return Int32.Parse(_fanrrenrstandbetr18); }
			set { _fanrrenrstandbetr18 = value.ToString(); }
		}

		public int fanrrenrstandbetr19
		{
			get { return Int32.Parse(_fanrrenrstandbetr19); }
			set { _fanrrenrstandbetr19 = value.ToString(); }
		}

		public int fanrrenrstandbetr20
		{
			get { return Int32.Parse(_fanrrenrstandbetr20); }
			set { _fanrrenrstandbetr20 = value.ToString(); }
		}

		public int fanrrenrstandbetr21
		{
			get { return Int32.Parse(_fanrrenrstandbetr21); }
			set { _fanrrenrstandbetr21 = value.ToString(); }
		}

		public int fanrrenrstandbetr22
		{
			get { return Int32.Parse(_fanrrenrstandbetr22); }
			set { _fanrrenrstandbetr22 = value.ToString(); }
		}

		public int fanrrenrstandbetr23
		{
			get { return Int32.Parse(_fanrrenrstandbetr23); }
			set { _fanrrenrstandbetr23 = value.ToString(); }
		}

		public int fanrrenrstandbetr24
		{
			get { return Int32.Parse(_fanrrenrstandbetr24); }
			set { _fanrrenrstandbetr24 = value.ToString(); }
		}

		public int fanrrenrstandbetr25
		{
			get { return Int32.Parse(_fanrrenrstandbetr25); }
			set { _fanrrenrstandbetr25 = value.ToString(); }
		}

		public int fanrrenrstandbetr26
		{
			get { return Int32.Parse(_fanrrenrstandbetr26); }
			set { _fanrrenrstandbetr26 = value.ToString(); }
		}

		public int fanrrenrstandbetr27
		{
			get { return Int32.Parse(_fanrrenrstandbetr27); }
			set { _fanrrenrstandbetr27 = value.ToString(); }
		}

		public int fanrrenrstandbetr28
		{
			get { return Int32.Parse(_fanrrenrstandbetr28); }
			set { _fanrrenrstandbetr28 = value.ToString(); }
		}

		public int fanrrenrstandbetr29
		{
			get { return Int32.Parse(_fanrrenrstandbetr29); }
			set { _fanrrenrstandbetr29 = value.ToString(); }
		}

		public int fanrrenrstandbetr30
		{
			get { return Int32.Parse(_fanrrenrstandbetr30); }
			set { _fanrrenrstandbetr30 = value.ToString(); }
		}

		/// <summary>
		/// This is the last column in both the read sequence and the write sequence. A failure
		/// anywhere earlier in SetRecordValues leaves it unread, and a failure earlier in Save
		/// leaves it unwritten.
		/// </summary>
		public int fanrbontinr
		{
			get { return Int32.Parse(_fanrbontinr); }
			set { _fanrbontinr = value.ToString(); }
		}

		#endregion
		#region Constructors

		/// <summary>
		/// Any exception while reading is swallowed here, so construction always succeeds.
		/// A field that could not be read only shows up later, when its getter or Save fails on the
		/// null string.
		/// </summary>
		public clskafanrsql(Record rec)
		{
			
			try
			{
							SetRecordValues(rec);
					}
			catch(Exception)
			{
				
			}
		}

		#endregion

		#region Public Methods

		public void SetRecordValues(Record rec)
		{
			// This is assigned before any read, so a later Save writes to this Record even if a
			// read below throws. Calling this method again with another Record points Save at that
			// one.
			_rec = rec;
			// Fields are read one after another in the order listed below. If any lookup throws,
			// the exception is passed on and every field after it keeps its earlier value. On a
			// fresh instance that earlier value is null.
			try
			{
							_fanrkey = _rec[GetEnName(kafanrKeys.fanrkey)].ToString();
							_fanrbonr = _rec[GetEnName(kafanrKeys.fanrbonr)].ToString();
							_fanrrenrstandard = _rec[GetEnName(kafanrKeys.fanrrenrstandard)].ToString();
							_fanrlfnr = _rec[GetEnName(kafanrKeys.fanrlfnr)].ToString();
							// The amount is copied as raw text like the other columns, and only
							// the getter and Save convert it.
							_fanrrenrbetrag = _rec[GetEnName(kafanrKeys.fanrrenrbetrag)].ToString();
							_fanrrenrabbetrag = _rec[GetEnName(kafanrKeys.fanrrenrabbetrag)].ToString();
							_fanrrenrfassung = _rec[GetEnName(kafanrKeys.fanrrenrfassung)].ToString();
							_fanrrenrstandbetr1 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr1)].ToString();
							_fanrrenrstandbetr2 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr2)].ToString();
							_fanrrenrstandbetr3 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr3)].ToString();
							_fanrrenrstandbetr4 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr4)].ToString();
							_fanrrenrstandbetr5 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr5)].ToString();
							_fanrrenrstandbetr6 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr6)].ToString();
							_fanrrenrstandbetr7 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr7)].ToString();
							_fanrrenrstandbetr8 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr8)].ToString();
							_fanrrenrstandbetr9 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr9)].ToString();
							_fanrrenrstandbetr10 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr10)].ToString();
							_fanrrenrstandbetr11 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr11)].ToString();
							_fanrrenrstandbetr12 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr12)].ToString();
							_fanrrenrstandbetr13 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr13)].ToString();
							_fanrrenrstandbetr14 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr14)].ToString();
							_fanrrenrstandbetr15 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr15)].ToString();
							_fanrrenrstandbetr16 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr16)].ToString();
							_fanrrenrstandbetr17 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr17)].ToString();
							_fanrrenrstandbetr18 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr18)].ToString();
							_fanrrenrstandbetr19 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr19)].ToString();
							_fanrrenrstandbetr20 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr20)].ToString();
							_fanrrenrstandbetr21 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr21)].ToString();
							_fanrrenrstandbetr22 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr22)].ToString();
							_fanrrenrstandbetr23 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr23)].ToString();
							_fanrrenrstandbetr24 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr24)].ToString();
							_fanrrenrstandbetr25 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr25)].ToString();
							_fanrrenrstandbetr26 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr26)].ToString();
							_fanrrenrstandbetr27 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr27)].ToString();
							_fanrrenrstandbetr28 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr28)].ToString();
							_fanrrenrstandbetr29 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr29)].ToString();
							_fanrrenrstandbetr30 = _rec[GetEnName(kafanrKeys.fanrrenrstandbetr30)].ToString();
							_fanrbontinr = _rec[GetEnName(kafanrKeys.fanrbontinr)].ToString();
					}
			catch(Exception)
			{
				// The bare throw rethrows with the original stack trace. A direct caller of
				// SetRecordValues sees the exception, and only the constructor's catch discards
				// it.
				throw;
			}

							
		}

		/// <summary>
		/// Writes every column back into _rec in the same order they were read, converting each
		/// integer text with Int32.Parse. Writes already made are not undone on failure. For
		/// example, if the slot 5 text is not an integer, the key, the six columns before the slots
		/// and slots 1 to 4 are already in the Record. The later columns keep their old values and
		/// the exception reaches the caller.
		/// </summary>
		public Record Save()
		{
       
			
			// The key is written untrimmed, exactly as it is stored.
			_rec[GetEnName(kafanrKeys.fanrkey)] = _fanrkey;
			// Integer columns go into the Record as int values, not as the text held in the field.
			_rec[GetEnName(kafanrKeys.fanrbonr)] = Int32.Parse(_fanrbonr);
			_rec[GetEnName(kafanrKeys.fanrrenrstandard)] = Int32.Parse(_fanrrenrstandard);
			_rec[GetEnName(kafanrKeys.fanrlfnr)] = Int32.Parse(_fanrlfnr);
			_rec[GetEnName(kafanrKeys.fanrrenrbetrag)] = clsHelp.GetDoubleString(clsHelp.GetDouble(_fanrrenrbetrag,0));
			_rec[GetEnName(kafanrKeys.fanrrenrabbetrag)] = Int32.Parse(_fanrrenrabbetrag);
			_rec[GetEnName(kafanrKeys.fanrrenrfassung)] = Int32.Parse(_fanrrenrfassung);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr1)] = Int32.Parse(_fanrrenrstandbetr1);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr2)] = Int32.Parse(_fanrrenrstandbetr2);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr3)] = Int32.Parse(_fanrrenrstandbetr3);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr4)] = Int32.Parse(_fanrrenrstandbetr4);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr5)] = Int32.Parse(_fanrrenrstandbetr5);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr6)] = Int32.Parse(_fanrrenrstandbetr6);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr7)] = Int32.Parse(_fanrrenrstandbetr7);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr8)] = Int32.Parse(_fanrrenrstandbetr8);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr9)] = Int32.Parse(_fanrrenrstandbetr9);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr10)] = Int32.Parse(_fanrrenrstandbetr10);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr11)] = Int32.Parse(_fanrrenrstandbetr11);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr12)] = Int32.Parse(_fanrrenrstandbetr12);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr13)] = Int32.Parse(_fanrrenrstandbetr13);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr14)] = Int32.Parse(_fanrrenrstandbetr14);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr15)] = Int32.Parse(_fanrrenrstandbetr15);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr16)] = Int32.Parse(_fanrrenrstandbetr16);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr17)] = Int32.Parse(_fanrrenrstandbetr17);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr18)] = Int32.Parse(_fanrrenrstandbetr18);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr19)] = Int32.Parse(_fanrrenrstandbetr19);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr20)] = Int32.Parse(_fanrrenrstandbetr20);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr21)] = Int32.Parse(_fanrrenrstandbetr21);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr22)] = Int32.Parse(_fanrrenrstandbetr22);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr23)] = Int32.Parse(_fanrrenrstandbetr23);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr24)] = Int32.Parse(_fanrrenrstandbetr24);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr25)] = Int32.Parse(_fanrrenrstandbetr25);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr26)] = Int32.Parse(_fanrrenrstandbetr26);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr27)] = Int32.Parse(_fanrrenrstandbetr27);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr28)] = Int32.Parse(_fanrrenrstandbetr28);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr29)] = Int32.Parse(_fanrrenrstandbetr29);
			_rec[GetEnName(kafanrKeys.fanrrenrstandbetr30)] = Int32.Parse(_fanrrenrstandbetr30);
			_rec[GetEnName(kafanrKeys.fanrbontinr)] = Int32.Parse(_fanrbontinr);
			
			// The returned reference is _rec itself, the same object given to the constructor or
			// to the last SetRecordValues call.
			return _rec;
		}

		#endregion

		#region Private and Protected Methods

		/// <summary>
		/// Returns the enum member's name, for example "fanrlfnr" for kafanrKeys.fanrlfnr, and that
		/// name is the key used on the Record. Renaming a member therefore changes which Record
		/// field is read and written, while reordering members changes nothing here.
		/// </summary>
		private string GetEnName(kafanrKeys e)
		{
			return Enum.GetName(typeof(kafanrKeys),e);
		}
        #endregion
		#region GetRecordFieldValue
		/// <summary>
		/// Reads one column straight from the Record passed in, not from _rec, and touches no field
		/// of this instance. The result is the raw ToString text, neither trimmed nor parsed. A
		/// null rec throws NullReferenceException.
		/// </summary>
		public string GetFieldValue(kafanrKeys e, Record rec)
		{
			return rec[GetEnName(e)].ToString();
		}
		#endregion

		/// <summary>
		/// Enums to simplify array access
		/// </summary>
		#region kafanrKeys
		public enum kafanrKeys
		{
			/// <summary>
			/// In this class only the member names are used, through GetEnName, and their numeric
			/// values play no part. The 38 members match the 38 string fields one to one.
			/// </summary>
			fanrkey,
			fanrbonr,
			fanrrenrstandard,
			fanrlfnr,
			fanrrenrbetrag,
			fanrrenrabbetrag,
			fanrrenrfassung,
			fanrrenrstandbetr1,
			fanrrenrstandbetr2,
			fanrrenrstandbetr3,
			fanrrenrstandbetr4,
			fanrrenrstandbetr5,
			fanrrenrstandbetr6,
			fanrrenrstandbetr7,
			fanrrenrstandbetr8,
			fanrrenrstandbetr9,
			fanrrenrstandbetr10,
			fanrrenrstandbetr11,
			fanrrenrstandbetr12,
			fanrrenrstandbetr13,
			fanrrenrstandbetr14,
			fanrrenrstandbetr15,
			fanrrenrstandbetr16,
			fanrrenrstandbetr17,
			fanrrenrstandbetr18,
			fanrrenrstandbetr19,
			fanrrenrstandbetr20,
			fanrrenrstandbetr21,
			fanrrenrstandbetr22,
			fanrrenrstandbetr23,
			fanrrenrstandbetr24,
			fanrrenrstandbetr25,
			fanrrenrstandbetr26,
			fanrrenrstandbetr27,
			fanrrenrstandbetr28,
			fanrrenrstandbetr29,
			fanrrenrstandbetr30,
			fanrbontinr
		}
		#endregion

	}
}
