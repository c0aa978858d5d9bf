/*
 * Holds the state of a Windows Forms form. Its controls are reached through internal virtual
 * properties over private backing fields. It also keeps SQL Server connections, plus ADO.NET
 * commands, readers, adapters, data sets, tables and views, grouped by a short prefix, and then a
 * long run of scalar working fields. Every property here locks the form instance via
 * MethodImplOptions.Synchronized for the length of its get or set. Fields start at their type
 * defaults (null, zero, false, DateTime.MinValue) and keep their last assigned value while the
 * form lives, so a value one method reads is whatever another method of the class left there.
 */
using ComponentAce.Compression.ZipForge;
using dllActualizaBDOpe;
using dllActualizaSsDat;
using dllActualizaSsKey;
using dllInstServSierra;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Management;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace JalnoLor
{
    public partial class frmIar_AltInsVta2 : Form
    {
        /// <summary>
        /// Container for components that are disposed along with the form; Container.Dispose
        /// disposes every component added to it, and the field stays null until something creates
        /// it.
        /// </summary>
        private IContainer components;
        private PictureBox _PicLogo;

        /// <summary>
        /// The accessors below are instance methods marked Synchronized, so the runtime locks on
        /// this form for each get or set. That is the same monitor used by lock(this) and by every
        /// other Synchronized member, so a thread holding it blocks all of them. The lock covers
        /// only the field read or write: Windows Forms controls still have to be touched from the
        /// thread that created them. Being internal virtual, the property can be overridden only
        /// inside this assembly, and an override does not change what the private field holds.
        /// </summary>
        internal virtual PictureBox PicLogo
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._PicLogo;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._PicLogo = value;
            }
        }

        /// <summary>
        /// ToolBar raises a single ButtonClick event for its buttons and passes the clicked
        /// ToolBarButton in the event arguments, so a handler tells buttons apart by reference to
        /// fields such as this one or by their Tag or Text.
        /// </summary>
        private ToolBarButton _ToolBarButton1;

        internal virtual ToolBarButton ToolBarButton1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._ToolBarButton1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._ToolBarButton1 = value;
            }
        }

        private ToolBarButton _ToolBarButton2;

        internal virtual ToolBarButton ToolBarButton2
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._ToolBarButton2;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._ToolBarButton2 = value;
            }
        }

        private ToolBarButton _Grabar;

        internal virtual ToolBarButton Grabar
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._Grabar;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._Grabar = value;
            }
        }

        private GroupBox _GroupBox1;

        internal virtual GroupBox GroupBox1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._GroupBox1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._GroupBox1 = value;
            }
        }

        /// <summary>
        /// One ToolTip serves any number of controls: SetToolTip stores text per control, and
        /// setting it again for the same control replaces the earlier text.
        /// </summary>
        private ToolTip _ToolTip1;

        internal virtual ToolTip ToolTip1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._ToolTip1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._ToolTip1 = value;
            }
        }

        /// <summary>
        /// ErrorProvider keeps a separate message per control through SetError and shows an icon
        /// beside that control, so one instance can flag several input controls at once; each stays
        /// flagged until its own text is replaced.
        /// </summary>
        private ErrorProvider _ErrorProv;

        internal virtual ErrorProvider ErrorProv
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._ErrorProv;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._ErrorProv = value;
            }
        }

        /// <summary>
        /// Buttons on a ToolBar take their pictures by ImageIndex from the image list assigned to
        /// the ToolBar's ImageList property.
        /// </summary>
        private ToolBar _tbaPrincipal;

        internal virtual ToolBar tbaPrincipal
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._tbaPrincipal;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._tbaPrincipal = value;
            }
        }

        /// <summary>
        /// DateTimePicker.Value carries a time of day as well as the date, so comparing it with a
        /// date-only value needs Value.Date; a pick made at 15:30 compares greater than the same
        /// day at midnight.
        /// </summary>
        private DateTimePicker _dtpFecha;

        internal virtual DateTimePicker dtpFecha
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._dtpFecha;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._dtpFecha = value;
            }
        }

        /// <summary>
        /// ProgressBar.Value must stay between Minimum and Maximum. With the defaults 0 and 100,
        /// setting 100 fills the bar and setting 101 throws ArgumentOutOfRangeException, so a
        /// counter driven past the maximum has to be clamped or the maximum raised first.
        /// </summary>
        private ProgressBar _PBar1;

        internal virtual ProgressBar PBar1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._PBar1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._PBar1 = value;
            }
        }

        /// <summary>
        /// Images are kept in insertion order, looked up by zero-based index or by key, and scaled
        /// to the list's ImageSize.
        /// </summary>
        private ImageList _ImageList1;

        internal virtual ImageList ImageList1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._ImageList1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._ImageList1 = value;
            }
        }

        private ToolBarButton _ToolBarButton3;

        internal virtual ToolBarButton ToolBarButton3
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._ToolBarButton3;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._ToolBarButton3 = value;
            }
        }

        private ToolBarButton _ToolBarButton4;

        internal virtual ToolBarButton ToolBarButton4
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._ToolBarButton4;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._ToolBarButton4 = value;
            }
        }

        private ToolBarButton _VerificarIva;

        internal virtual ToolBarButton VerificarIva
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._VerificarIva;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._VerificarIva = value;
            }
        }

        /// <summary>
        /// The DataGrid shows whatever DataSource and DataMember point to; its columns follow a
        /// style from TableStyles only when that style's MappingName matches the bound list's name.
        /// </summary>
        private DataGrid _grdAju;

        internal virtual DataGrid grdAju
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._grdAju;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._grdAju = value;
            }
        }

        /// <summary>
        /// A DataGridTableStyle has no effect until it sits in a grid's TableStyles and its
        /// MappingName equals the bound table's name; a DataTable named T needs MappingName T,
        /// otherwise the grid builds default columns.
        /// </summary>
        private DataGridTableStyle _DataGridTableStyle1;

        internal virtual DataGridTableStyle DataGridTableStyle1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._DataGridTableStyle1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._DataGridTableStyle1 = value;
            }
        }

        /// <summary>
        /// lblLoc is declared as a GroupBox, a container whose Controls collection holds child
        /// controls, not as a Label with text of its own.
        /// </summary>
        private GroupBox _lblLoc;

        internal virtual GroupBox lblLoc
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._lblLoc;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._lblLoc = value;
            }
        }

        private Label _lblUrl;

        internal virtual Label lblUrl
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._lblUrl;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._lblUrl = value;
            }
        }

        private Label _lblNumLoc;

        internal virtual Label lblNumLoc
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._lblNumLoc;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._lblNumLoc = value;
            }
        }

        private Label _lblNombreLoc;

        internal virtual Label lblNombreLoc
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._lblNombreLoc;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._lblNombreLoc = value;
            }
        }

        private Label _Label6;

        internal virtual Label Label6
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._Label6;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._Label6 = value;
            }
        }

        private Label _Label7;

        internal virtual Label Label7
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._Label7;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._Label7 = value;
            }
        }

        private Label _Label8;

        internal virtual Label Label8
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._Label8;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._Label8 = value;
            }
        }

        private Button _btnLoc;

        internal virtual Button btnLoc
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._btnLoc;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._btnLoc = value;
            }
        }

        private Label _Label1;

        internal virtual Label Label1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._Label1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._Label1 = value;
            }
        }

        private GroupBox _GroupBox2;

        internal virtual GroupBox GroupBox2
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._GroupBox2;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._GroupBox2 = value;
            }
        }

        private Label _lblUltfec;

        internal virtual Label lblUltfec
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._lblUltfec;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._lblUltfec = value;
            }
        }

        private Label _lblUltNom;

        internal virtual Label lblUltNom
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._lblUltNom;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._lblUltNom = value;
            }
        }

        private Label _lblUltNum;

        internal virtual Label lblUltNum
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._lblUltNum;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._lblUltNum = value;
            }
        }

        private ToolBarButton _ToolBarButton5;

        internal virtual ToolBarButton ToolBarButton5
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._ToolBarButton5;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._ToolBarButton5 = value;
            }
        }

        private ToolBarButton _Verificar;

        internal virtual ToolBarButton Verificar
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._Verificar;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._Verificar = value;
            }
        }

        /// <summary>
        /// Controls on one form share the form's BindingContext, so if grdCdx and grdAju were bound
        /// to the same DataSource and DataMember they would share one CurrencyManager and move
        /// their current row together.
        /// </summary>
        private DataGrid _grdCdx;

        internal virtual DataGrid grdCdx
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._grdCdx;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._grdCdx = value;
            }
        }

        private ToolBarButton _Info;

        internal virtual ToolBarButton Info
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._Info;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._Info = value;
            }
        }

        /// <summary>
        /// These three references start null, and members of their types can be reached only once
        /// instances are assigned.
        /// </summary>
        private claseExhibeLogo claExhibeLogo;
        private claseCostoBasico claCtoBas;
        private frmIar_Información frmInformacion;
        // Conexiones.
        private SqlConnection cnnBDOpe;
        /// <summary>
        /// SqlConnection.Open throws InvalidOperationException when the connection is already open,
        /// while Close can be called on a closed one without error. Connections with identical
        /// connection strings draw from the same pool, so these fields can share a few physical
        /// connections when they are opened and closed in turn.
        /// </summary>
        private SqlConnection cnnBDSum;
        private SqlConnection cnnBDOr1;
        private SqlConnection cnnBDSta;
        private SqlConnection cnnBDOpeDoc;
        private SqlConnection cnnBDRec;
        private SqlConnection cnnBDUpc;
        private SqlConnection cnnBDOpeLoc;
        private SqlConnection cnnBDOpePos;
        private SqlConnection cnnBDOpeIva;
        /// <summary>
        /// Open also throws InvalidOperationException while ConnectionString is unset, so each of
        /// these connections needs its string assigned before first use.
        /// </summary>
        private SqlConnection cnnBDOpeCua;
        private SqlConnection cnnBDOpePlu;
        private SqlConnection cnnBDOpeIns;
        private SqlConnection cnnBDOpeIar;
        private SqlConnection cnnBDOpeCdx;
        private SqlConnection cnnBDOpeVnc;
        private SqlConnection cnnBDOpeAnv;
        private SqlConnection cnnBDOpeRec;
        private SqlConnection cnnBDOpeCdxPru;
        private SqlConnection cnnBDOpeVta;
        private SqlConnection cnnBDOpeCta;
        private SqlConnection cnnBDOpeAju;
        private SqlConnection cnnBDOpeInsRec;
        private SqlConnection cnnBDOpeInsBas;
        private SqlConnection cnnBDOpeInsC;
        private SqlConnection cnnBDOpeBas;
        // Documentos.
        private SqlDataAdapter dapTip;
        /// <summary>
        /// A SqlCommand runs on the connection held in its Connection property, which has to be
        /// open for ExecuteReader, ExecuteScalar or ExecuteNonQuery.
        /// </summary>
        private SqlCommand cmdTip;
        /// <summary>
        /// While a SqlDataReader is open, its connection accepts no other command unless MARS is
        /// enabled. Read returns false at once when the query yields zero rows, so a loop over Read
        /// simply does not run.
        /// </summary>
        private SqlDataReader darTip;
        /// <summary>
        /// SqlDataAdapter.Fill adds rows to the target table: filling a 5-row result twice without
        /// clearing gives 10 rows, unless the table has a primary key, in which case matching rows
        /// are updated instead. Fill opens a closed connection and closes it again, but leaves an
        /// open one open.
        /// </summary>
        private DataSet dasTip;
        /// <summary>
        /// A DataView is a live view over one DataTable; RowFilter and Sort change what it exposes
        /// without copying rows, and later edits to the table show through it.
        /// </summary>
        private DataView davTip;
        private DataTable datTip;
        /// <summary>
        /// String fields such as this start null; concatenation with + treats null as empty, but
        /// calling a method on it, such as Trim, throws NullReferenceException.
        /// </summary>
        private string strTip;


        // Sum.
        private SqlCommand cmdSum;
        private string strSum;
        // Iva
        private SqlDataAdapter dapIva;
        private SqlCommand cmdIva;
        private SqlDataReader darIva;
        private DataSet dasIva;
        private string strIva;

        private DataView davDoc;
        // Docs.
        private SqlDataAdapter dapDoc;
        private DataSet dasDoc;
        private DataTable datDoc;
        private string strDoc;
        private SqlCommand cmdDoc;
        private SqlDataReader darDoc;

        // Ins.
        private SqlDataAdapter dapIns;
        private SqlCommand cmdIns;
        private SqlDataReader darIns;
        private DataSet dasIns;
        private string strIns;
        // Ope.
        private SqlDataAdapter dapOpe;
        private DataSet dasOpe;
        private SqlDataReader darOpe;
        private SqlCommand cmdOpe;
        private DataView davOpe;
        private string strOpe;

        // Or1
        private SqlDataAdapter dapOr1;
        private DataSet dasOr1;
        private SqlDataReader darOr1;
        private SqlCommand cmdOr1;
        private DataView davOr1;
        private string strOr1;

        // Vnc.
        private SqlDataAdapter dapVnc;
        private DataSet dasVnc;
        private SqlCommand cmdVnc;
        private string strVnc;
        private DataView davVnc;
        /// <summary>
        /// A DataTable that belongs to one DataSet cannot be added to another; Tables.Add of it to
        /// a second DataSet throws ArgumentException.
        /// </summary>
        private DataTable datVnc;
        private SqlDataReader darVnc;
        // Loc.
        private SqlDataAdapter dapLoc;
        private SqlCommand cmdLoc;
        private SqlDataReader darLoc;
        private DataSet dasLoc;
        private string strLoc;
        private DataView davLoc;
        private DataTable datLoc;
        // Pos.
        private SqlDataAdapter dapPos;
        private SqlCommand cmdPos;
        private SqlDataReader darPos;
        private DataSet dasPos;
        private string strPos;
        private DataView davPos;
        private DataTable datPos;
        // Iar.
        private SqlDataAdapter dapIar;
        private SqlCommand cmdIar;
        private SqlDataReader darIar;
        private DataSet dasIar;
        private string strIar;
        private DataView davIar;
        private DataTable datIar;
        // Sta.
        private SqlDataAdapter dapSta;
        private SqlCommand cmdSta;
        private SqlDataReader darSta;
        private DataSet dasSta;
        private string strStaI;
        /// <summary>
        /// davSta is declared as a DataTable, unlike the other dav fields, which are DataView.
        /// DataView members such as RowFilter or Sort are therefore not on it, and a filtered view
        /// of it needs davSta.DefaultView or a new DataView.
        /// </summary>
        private DataTable davSta;
        // Plu.
        private SqlDataAdapter dapPlu;
        private SqlCommand cmdPlu;
        private SqlDataReader darPlu;
        private DataSet dasPlu;
        private string strPlu;
        private DataView davPlu;
        private DataTable datPlu;
        // Cdc.
        private SqlDataAdapter dapCdc;
        private SqlCommand cmdCdc;
        private SqlDataReader darCdc;
        private DataSet dasCdc;
        private string strCdc;
        private DataView davCdc;
        private DataTable datCdc;

        // Cdx.
        private SqlDataAdapter dapCdx;
        private SqlCommand cmdCdx;
        private SqlDataReader darCdx;
        private DataSet dasCdx;
        private string strCdx;
        private DataView davCdx;
        /// <summary>
        /// DataTable.DefaultView returns one shared DataView, and binding a grid to a DataTable
        /// binds to that view, so a RowFilter set through DefaultView also changes what such a grid
        /// shows.
        /// </summary>
        private DataTable datCdx;

        // Rec.
        private SqlDataAdapter dapRec;
        private DataSet dasRec;
        private SqlCommand cmdRec;
        private string strRec;
        private DataView davRec;
        private DataTable datRec;
        private SqlDataReader darRec;

        // Anv.
        private SqlDataAdapter dapAnv;
        private DataSet dasAnv;
        private SqlCommand cmdAnv;
        private string strAnv;
        private DataView davAnv;
        private DataTable datAnv;
        private SqlDataReader darAnv;

        // Bas.
        private SqlDataAdapter dapBas;
        private DataSet dasBas;
        private SqlCommand cmdBas;
        private SqlDataReader darBas;
        private string strBas;
        private DataView davBas;
        private DataTable datBas;

        // CdxPru.
        private SqlDataAdapter dapCdxPru;
        private SqlCommand cmdCdxPru;
        private SqlDataReader darCdxPru;
        private DataSet dasCdxPru;
        private string strCdxPru;
        private DataView davCdxPru;
        private DataTable datCdxPru;

        // Vta.
        private SqlDataAdapter dapVta;
        private SqlCommand cmdVta;
        private SqlDataReader darVta;
        private DataSet dasVta;
        private string strVta;
        private DataView davVta;
        private DataTable datVta;

        // Cta.
        private SqlDataAdapter dapCta;
        private SqlCommand cmdCta;
        private SqlDataReader darCta;
        private DataSet dasCta;
        private string strCta;
        private DataView davCta;
        private DataTable datCta;

        // Aju.
        private SqlDataAdapter dapAju;
        private SqlCommand cmdAju;
        private SqlDataReader darAju;
        private DataSet dasAju;
        private string strAju;
        private DataView davAju;
        private DataTable datAju;

        // Cua.
        private SqlDataAdapter dapCua;
        private string strCua;
        private DataView davInsRec;
        private SqlDataAdapter dapInsRec;
        private DataSet dasInsRec;
        private DataTable datInsRec;
        private string strInsRec;
        private SqlCommand cmdInsRec;
        private SqlDataReader darInsRec;
        private DataView davInsBas;
        private SqlDataAdapter dapInsBas;
        private DataSet dasInsBas;
        private DataTable datInsBas;
        private string strInsBas;
        private SqlCommand cmdInsBas;
        private SqlDataReader darInsBas;
        /// <summary>
        /// davInsC and davInsCA are separate DataView fields; each keeps its own RowFilter and
        /// Sort, so two selections can be held at once, over the same table or different ones.
        /// </summary>
        private DataView davInsC;
        private DataView davInsCA;
        private SqlDataAdapter dapInsC;
        private DataSet dasInsC;
        private DataTable datInsC;
        private string strInsC;
        private SqlCommand cmdInsC;
        private SqlDataReader darInsC;


        // Datos.
        private SqlCommand cmdDatos;
        private string strDatos;
        // Error.
        private string[] MsgErr;
        /// <summary>
        /// bolError and the other bool flags start false on each new instance of the form and keep
        /// their last value until reassigned.
        /// </summary>
        private bool bolError;
        private bool bolExisteLoc;
        private bool bolExisteSta;
        // Variables locales.
        private string strTemporal;
        private string strI;
        private string strTit;

        /// <summary>
        /// int counters and indexes start at zero; unless checked arithmetic is enabled, a sum past
        /// 2147483647 wraps to a negative value instead of throwing.
        /// </summary>
        private int intMax;
        private int intP;
        private int intPR;
        private int intPM;
        private string strMensaje;
        private string strPosb;
        private string strPosbxxx;
        private string strPluToCsv;
        private string strOrder1;
        private string strBKmmddaaaa;
        private string strPathBK;
        private string strPathIar;
        private string strPathPos;
        private string strLinea;
        private string strFolioDe;
        private string strFolioA;
        private string strFolioSt;
        private int intLinea;
        private int intReg;
        /// <summary>
        /// decimal keeps base-10 digits exactly, so 0.10 + 0.20 gives exactly 0.30 where double
        /// would give 0.30000000000000004; a result beyond about 7.9 × 10^28 throws
        /// OverflowException rather than wrapping.
        /// </summary>
        private decimal decSubtotal;
        private decimal decTotal;
        private decimal decIva;
        private decimal decTotalIva;
        private decimal decPagos;
        private decimal decAbierto;
        private decimal decSubtotalx;
        private decimal decTotalx;
        private decimal decCambio;
        private decimal decPropina;
        private decimal decCancela;
        /// <summary>
        /// These arrays are null until allocated; after new decimal[5] the elements are 0 and valid
        /// indexes run 0 to 4, so index 5 throws IndexOutOfRangeException.
        /// </summary>
        private decimal[] decTip;
        private decimal[] decTotalLoc;
        private decimal[] decTotalHor;
        private decimal[] decTotalPago;
        private decimal[] decTotalSup;
        private decimal[] decSupP;
        private decimal decTem;
        private decimal decTem2;
        private decimal decTem3;
        /// <summary>
        /// Elements of a newly allocated string array start null, not empty.
        /// </summary>
        private string[] strSupT;
        private int intLoc;
        private int intHor;
        private int intTotClientes;
        private int intClientes;
        private int intTotCuentas;
        private int intTotPlus;
        private bool bolErrTransf;

        private string strFechag;
        private string strFechaBk;
        private string strB10;
        private string strB40;
        private decimal decB10;
        private decimal decP1;
        private decimal decP2;
        private decimal decP3;
        private decimal decP4;
        private int intI;
        private int intK;
        private int intJ;
        private int intR;

        /// <summary>
        /// ZipForge1 is a component of the ComponentAce ZipForge library and stays null until an
        /// instance is created.
        /// </summary>
        private ZipForge ZipForge1;
        private string strZip;

        /// <summary>
        /// A Process holds an operating-system handle after Start; Dispose or Close releases it,
        /// and ExitCode can be read only after the process has exited, otherwise it throws
        /// InvalidOperationException.
        /// </summary>
        private Process proLoc;
        private string strPF;
        private string strPathWget;

        private int intMensaje;
        /// <summary>
        /// Respuesta is typed object, so a value type stored in it is boxed and == compares
        /// references; comparing it with a value needs Equals or a cast back to the original type.
        /// </summary>
        private object Respuesta;

        /// <summary>
        /// Fields from here on have no access modifier, which in a class means private, the same as
        /// the fields above.
        /// </summary>
        string strDirSie;
        string strDirUti;
        string strClavePrm;
        string strNumPlu;
        string strNomPlu;
        string strNcoPlu;
        string strLocal;
        string strTPos;
        string strFecVta;
        string strCve;
        string strClave;
        string strClaveRec;
        string strClaveIns;
        string strCveInsC;
        string strPrm;
        string strFiltro;
        // Upc.
        string strUpcAlt;
        string strUpcAnt;
        // Ins.
        string strNumAlm;

        string strClaveBas;
        string strClavePos;
        string strClaveLoc;
        string strClaveAlm;
        decimal decPr1Plu;
        decimal decPr2Plu;
        decimal decPr3Plu;
        decimal decTotVta;
        decimal decTotPlu;
        decimal decSubPlu;
        decimal decSubVta;
        decimal decPor;
        decimal decPreUni;
        decimal decCan;
        decimal decVta;
        decimal decCtoMap;
        decimal decCtoMao;
        decimal decCtoEqu;
        decimal decCtoDir;
        decimal decCtoInd;
        decimal decCtoUni;
        decimal decUsoHer;
        decimal decManInt;
        decimal decTotPlus;
        decimal decTotImp;
        decimal decTotCto;
        decimal decPmi;
        decimal decPreVta;
        decimal decPorCto1;
        decimal decPorCto2;
        decimal decCtoRec;
        decimal decPde;
        decimal decCto;
        decimal decCtoBas;
        decimal decSubImp;
        decimal decPlus;
        decimal decTotDif;
        decimal decTotPor;
        decimal decFr;
        decimal decCanRec;
        decimal decCanBas;
        decimal decPorDsp;
        decimal decCanIns;
        decimal decUnitIns;
        decimal decCanA;
        decimal decFar;
        decimal decCtoVta;
        decimal decDif;
        decimal decVnc;
        decimal decPnc;
        decimal decAju;
        decimal DecNaj;
        decimal decTotIva;
        decimal decCor;
        decimal decImp;
        decimal decPorCor;
        decimal decPorPlu;
        decimal decAjuSiva;
        decimal decCtoAju;
        decimal decTotCtoAju;
        decimal decTot;
        decimal decTotMnu;
        decimal decNet;
        decimal decIvaVnc;
        decimal decPlu;
        decimal decMnu;
        decimal decPer;
        decimal decCtoUpc;
        int intKB;
        bool bolExistePlu;
        bool bolExisteIar;
        bool bolExisteRec;
        bool bolExisteIns;
        bool bolExisteAju;
        bool bolExisteAnv;
        bool bolExisteUpc;
        bool bolExistePos;
        /// <summary>
        /// A DateTime field defaults to DateTime.MinValue, so reading datFecVta before it is set
        /// yields that value rather than an error; datFec below behaves the same.
        /// </summary>
        DateTime datFecVta;

        DataRow dr1;
        DataRow dr2;
        DataRow dr3;
        DataRow dr4;
        DataRow dr5;
        /// <summary>
        /// intMnuTip starts null like the other arrays; once allocated, its int elements start at
        /// zero.
        /// </summary>
        int[] intMnuTip;
        string strVacio;
        string strFue;
        string strDes;

        string str1;
        string str2;

        string strPath;
        string strUpc;
        // para los activos asociados. 
        string strCveIns;

        string strStaUpc;
        string strCveUpc;
        string strCveAnv;
        string strNumPluX;
        string strComent;
        string strHora;
        string strSta;
        string strCveCta;
        string strPtr;
        string strAlm;
        string strClaveAnv;
        string strLinea2;
        string strTxt;
        string strTp1;
        string strTp2;
        string strDesc;

        string strUco;

        string strTabIvaUpc;
        string strNumSuc;
        string strNomSuc;


        decimal decPorRea;
        decimal decPorIde;
        decimal decPveVta;
        decimal decPveIde;
        decimal decPerdida;
        decimal decPco;
        decimal decPorIvaUpc;

        decimal decIvaAnt;
        decimal decPorIva;
        decimal decSubIva;

        decimal decToTotVta;
        decimal decImpX;

        decimal decAjuPlu;
        decimal decIvaCta;

        decimal decCorTot;
        decimal decAjuAnt;
        decimal decAjuTot;
        decimal decAjuAntTot;

        int intStaTxt;
        decimal decSubVtaIva;
        decimal decAjuVtaIva;
        decimal decTotCta;

        decimal decAjuTotPlu;
        decimal decVtaNet;
        decimal decTotVtaPlu;
        decimal decCorCta;

        /// <summary>
        /// The A, B, AA and BA sets each hold a Vta, Cto and Por decimal starting at 0; dividing
        /// one by another while the divisor is still 0 throws DivideByZeroException.
        /// </summary>
        decimal decVal;
        decimal decVtaA;
        decimal decCtoA;
        decimal decPorA;

        decimal decVtaB;
        decimal decCtoB;
        decimal decPorB;

        decimal decVtaAA;
        decimal decCtoAA;
        decimal decPorAA;

        decimal decVtaBA;
        decimal decCtoBA;
        decimal decPorBA;

        decimal decAjuAB;
        decimal decCtoAB;

        decimal decIva2;
        decimal decSum;

        string strSistema;
        string strTem;

        string strArch;
        string strRcd;

        string strlin;

        string strPathDocs;

        Module1.RegistroTem strRegTem;

        /// <summary>
        /// OpenFileDialog.FileName holds a chosen path only after ShowDialog returns
        /// DialogResult.OK; the dialog implements IDisposable.
        /// </summary>
        OpenFileDialog opfExplorador;
        /// <summary>
        /// stmRuta is typed as the abstract Stream, so it can hold a FileStream or any other
        /// stream; an open file stream keeps its file handle until it is closed or disposed.
        /// </summary>
        Stream stmRuta;
        FileStream fs;

        BinaryReader br;

        /// <summary>
        /// proProc holds its own Process handle, independent of proLoc.
        /// </summary>
        Process proProc;

        int intKont;
        int intSubPlu;


        DateTime datFec;
        bool bolExisteDoc;
        string strArchCdx;
        string strDirUtiCdx;

        /// <summary>
        /// bolStatus, like bolExisteDoc above, is false until assigned.
        /// </summary>
        bool bolStatus;
    }
}
