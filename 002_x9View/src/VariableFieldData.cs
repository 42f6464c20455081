using System;
using System.Collections.Generic;
using System.IO;

namespace x9View
{
    /// <summary>
    /// This is a class that provides the capability to access variable data
    /// images that are embedded on an image view detail, for example.
    /// </summary>
    public class VariableFieldData
    {
		string m_ext;			// extension
		FieldData m_lengthField;
		FieldData m_field;
		long m_offset;

        string m_newPath;
        long m_newOffset;
		
		public VariableFieldData(FieldData field, FieldData lengthField, string ext)
        {
            m_ext		= ext;
			m_lengthField = lengthField;
			m_field		= field;
			m_offset	= 0;
        }

        /// <summary>
        /// Provides access to the bytes of data associated with the variable data images.
        /// </summary>
		public byte[] Data
		{
			get
			{
                byte []array = null;

                if (IsValid)
                {
                    bool bIsClosable = false;
				    Stream stream = null;
				    try
				    {
					    if (!this.IsEmbedded)
					    {
						    if (m_field.TheFile.IsServer)
						    {
                                stream = new x9MemStream(m_field.Text);
						    }
						    else
						    {
							    stream = new FileStream(m_field.Text, FileMode.Open, FileAccess.Read, FileShare.Read, 8, FileOptions.SequentialScan);
						    }
						    bIsClosable = true;
					    }
					    else
                            stream = m_field.TheFile.FileStream;

                        if (stream != null)
                        {
                            array = new byte[Length];
                            stream.Position = Offset;
                            stream.Read(array, 0, (int)Length);
                        }
				    }
				    catch(Exception ex)
				    {
                        Log.LogException(ex);
				    }

				    if (bIsClosable && stream != null)
				    {
					    stream.Close();
					    stream = null;
				    }
                }
                return array;
            }
		}

        public string Ext
        {
            get
            {
                return m_ext;
            }
        }

        /// <summary>
        /// Indicates if the variable data is embedded (this is the case if its Offset is different than zero).
        /// </summary>
		public bool IsEmbedded
		{
			get
			{
				return this.Offset != 0;
			}
		}

        /// <summary>
        /// Indicates if the variable data image is valid or not.  This condition is
        /// most likely to be false if the variable data has changed since the image was
        /// last analyzed.
        /// </summary>
        public bool IsValid
        {
            get
            {
                bool result = false;

                if (!IsEmbedded)   // its a file by itself
                    result = File.Exists(this.m_field.Text);
                else			  // its embedded in a detail
                {
                    BaseRecord br = this.m_field.Parent;
                    long length = this.Length;
                    if ((length != 0) && (Offset >= br.BaseOffset) && ((Offset + length) <= (br.BaseOffset + br.ActualRecordLength)))
                        result = true;
                }

                return result;
            }
        }

        /// <summary>
        /// This is the number of bytes the variable data image takes up, either
        /// in a file or in a detail record
        /// </summary>
		public long Length
		{
			get
			{
                long result = 0;
				if (m_lengthField != null && !long.TryParse(m_lengthField.Text, out result))
                    result = 0;

				return result;
			}
		}

        /// <summary>
        /// This is the offset into a detail (either embedded or follows a detail) or into
        /// a file that represents the start of the variable data images.
        /// </summary>
		public long Offset
		{
			get
			{
				return m_offset;
			}
			set
			{
				m_offset = value;
			}
		}

        /// <summary>
        /// Provides the path to the file on disk that represents the variable data image.
        /// If this is null, the image is embedded and can only be accessed by IV data
        /// structure itself.
        /// </summary>
        public string Path
        {
            get
            {
                if (!IsEmbedded)
                {
                    return this.m_field.Text;
                }

                return null;
            }
        }

        /// <summary>
        /// This is the most important function in this class.  It provides the ability
        /// to validate the outcome of any action taken with the underlying variable data.
        /// </summary>
        /// <param name="messages">This list of messages is updated with any analysis findings.</param>
        /// <returns>The error state of the issue encountered, if any.</returns>
        public eObjectState Analyze(ref List<LogMessage> messages)
        {
            eObjectState result = eObjectState.Error;
            string s = m_lengthField.Text;
            long len;
            if (!long.TryParse(s, out len))
                len = 0;

            if (!IsEmbedded)
            {
                s = m_field.Text;
                bool b = true;
                bool fileFound = false;
                bool accessDenied = false;
                bool pathTooLong = false;
                try
                {
                    FileInfo fi = new FileInfo(s);
                    if (!fi.Exists)
                    {
                        messages.Add(LogMessage.FileDoesNotExist);
                        b = false;
                    }

                    else
                    {
                        fileFound = true;
                        if (fi.Length != len)
                        {
                            messages.Add(LogMessage.InvalidFileLength);
                            b = false;
                        }
                    }
                }
                catch (System.Security.SecurityException)
                {
                    accessDenied = true;
                }
                catch (System.ArgumentException)
                {
                }
                catch (System.UnauthorizedAccessException)
                {
                    accessDenied = true;
                }
                catch (System.IO.PathTooLongException)
                {
                    pathTooLong = true;
                }
                catch (System.NotSupportedException)
                {
                    pathTooLong = true;
                }

                if (accessDenied)
                {
                    messages.Add(LogMessage.AccessDenied);
                    b = false;
                }
                if (pathTooLong)
                {
                    messages.Add(LogMessage.InvalidPath);
                    b = false;
                }
                if (!fileFound && (len != 0))
                {
                    messages.Add(LogMessage.InvalidLength);
                    b = false;
                }

                if (!b)
                    return result;
            }
            else
            {
                BaseRecord br = m_field.Parent;
                if (Offset < br.BaseOffset || Offset + len > br.BaseOffset + br.ActualRecordLength)
                {
                    messages.Add(LogMessage.InvalidLength);
                    return result;
                }
            }

            result = eObjectState.Valid;
            return result;
        }

        /// <summary>
        /// This function updates the data structure background to reflect the path or offset
        /// of the varaible data image, depending on whether it is embeded or not.
        /// </summary>
        public void FinalizeSave()
        {
            if (m_newPath != null)
            {
                m_field.Text = m_newPath;
                m_offset = 0;
            }
            else
            {
                m_offset = m_newOffset;
                m_field.Text = "";
            }

            m_field.IsModified = false;
        }

        /// <summary>
        /// Use this function to provide a new path for the underlying variable data.
        /// </summary>
        /// <param name="newPath"></param>
        public void Move(string newPath)
        {
            m_newPath = newPath;
            m_newOffset = 0;
        }

        /// <summary>
        /// Use this function to provide a new offset for the underlying variable data.
        /// This will indicate to the system that the variable data images are to be
        /// embedded in the image detail.
        /// </summary>
        /// <param name="newOffset"></param>
        public void Move(long newOffset)
        {
            m_newOffset = newOffset;
            m_newPath = null;
        }

        /// <summary>
        /// This function synchronizes the image detail length field with the
        /// actual variable data images.
        /// </summary>
        public void UpdateTotals()
        {
            if (!IsEmbedded)
            {
                long lenFile = 0;
                long lenField = 0;
                bool fileFound = false;

                try
                {
                    FileInfo fi = new FileInfo(m_field.Text);
                    if (fi.Exists)
                    {
                        lenFile = fi.Length;
                        fileFound = true;
                    }
                }
                catch (System.Exception)
                {
                    return;
                }

                long.TryParse(m_lengthField.Text, out lenField);
                if (lenFile != lenField)
                {
                    m_lengthField.Text = lenFile.ToString();
                    if (!fileFound && !IsEmbedded)
                        m_field.Text = "";
                    m_field.Parent.IsDirty = true;
                    m_field.Analyze();
                }
            }
        }
    }
}
