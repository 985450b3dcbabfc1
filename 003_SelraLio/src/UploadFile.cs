/*
 * Holds one file for a form upload: its form field name, file name, content type and the stream to
 * read it from.
 */
using System;
using System.IO;

namespace SelraLio
{   
    public class UploadFile
    {

        public UploadFile()
        {
            // Generic binary type is the default until a caller sets a more specific one.
            ContentType="application/octet-stream";
        }

        /// <summary>
        /// form里的name
        /// </summary>
        public String Name
        {
            get;
            set;
        }

        /// <summary>
        /// 文件名
        /// </summary>
        public String Filename
        {
            get;
            set;
        }   

        /// <summary>
        /// 文件类型
        /// </summary>
        public String ContentType
        {
            get;
            set;
        }

        /// <summary>
        /// 要上传的文件流
        /// </summary>
        public Stream Stream
        {
            // Nothing here opens or disposes this stream, so it stays the caller's to manage.
            get;
            set;
        }
    }
}
