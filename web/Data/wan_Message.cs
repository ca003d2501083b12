/*
 * Records order-capture messages and reads them back through one insert and two overloads of
 * GetMessageSearch. The parameterless overload runs Pr_GetMessageSearch, and the int overload runs
 * Pr_GetMessageSearchByID for one @MessageID. Both overloads return an open reader for the caller
 * to close.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Web;

	public class wan_Message
	{	
		public wan_Message()
		{
		}
		/// <summary>
		/// 添加拍单信息 
		/// </summary>
		public int AddMessage(string sMessageLine, int nGameID, string sMessageQQ, string sMessagePhone, string sMessageOrder)
		{
			SQLHelper obj = new SQLHelper();
			// @MessageOrder is sent as Text with size 16000, the same setting AddBusiness uses for
			// agreement text.
			SqlParameter[] Params ={			
										obj.CreateInParam("@MessageLine",SqlDbType.VarChar,100,sMessageLine),
										obj.CreateInParam("@GameID",SqlDbType.Int,4,nGameID),
										obj.CreateInParam("@MessageQQ",SqlDbType.VarChar,100,sMessageQQ),
										obj.CreateInParam("@MessagePhone",SqlDbType.VarChar,50,sMessagePhone),
										obj.CreateInParam("@MessageOrder",SqlDbType.Text,16000,sMessageOrder)
									};
			try
			{
				// Returns RunProc's int; any exception type is rewrapped with the original kept as
				// InnerException.
				return obj.RunProc("Pr_AddMessage",Params);
			}
			catch(Exception e)
			{
				throw new Exception(e.Message,e);
			}
		}
		/// <summary>
		/// 查询最新10条拍单资料
		/// </summary>
		public SqlDataReader GetMessageSearch()
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;
			try
			{
				obj.RunProc("Pr_GetMessageSearch",out objSDR);
			}
			catch(SqlException e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}
		/// <summary>
		/// 查询单个拍单资料
		/// </summary>
		/// <param name="nMessageID"></param>
		/// <returns></returns>
		public SqlDataReader GetMessageSearch(int nMessageID)
		{
			SQLHelper obj = new SQLHelper();
			SqlDataReader objSDR=null;
			SqlParameter[] Params ={			
									obj.CreateInParam("@MessageID",SqlDbType.Int,4,nMessageID)
									};

			try
			{
				// Only the ID parameter differs from the parameterless overload; only SqlException
				// is rewrapped.
				obj.RunProc("Pr_GetMessageSearchByID",Params,out objSDR);
			}
			catch(SqlException e)
			{
				throw new Exception(e.Message,e);
			}
			return objSDR;
		}
	}
