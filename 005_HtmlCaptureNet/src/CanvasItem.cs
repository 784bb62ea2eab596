using System;
using System.Threading;
using System.Xml;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;
using Syteren.HtmlCaptureNet;

/// <summary>
/// Абстрактный класс, являющийся базовым для всех графических узлов.
/// </summary>
internal abstract class CanvasItem : XmlNodeBase
{
	/// <summary>
	/// Загрузчик HTML-страницы.
	/// </summary>
	private HtmlCaptureBrowser2 browser;

	/// <summary>
	/// Флаг актуальности матрицы преобразования.
	/// </summary>
	private Boolean worldTransformValid;

	/// <summary>
	/// Таблица стилей.
	/// </summary>
	protected StyleSheet Context;

	/// <summary>
	/// Статус загрузки страницы.
	/// </summary>
	private Status status;

	/// <summary>
	/// Параметры загрузки страницы.
	/// </summary>
	private CaptureSettings settings;

	/// <summary>
	/// Изображения.
	/// </summary>
	private Bitmap snapshot;

	/// <summary>
	/// Собственная матрица преобразования.
	/// </summary>
	private Matrix localTransform = new Matrix();

	/// <summary>
	/// Итоговая матрица преобразования с учетом родителей.
	/// </summary>
	private Matrix worldTransform = new Matrix();

	/// <summary>
	/// Границы примитива.
	/// </summary>
	public abstract RectangleF GetBounds();

	/// <summary>
	/// Область отсечения примитива.
	/// </summary>
	public abstract Region GetClipRegion();

	/// <summary>
	/// Отрисовка содержимого примитива.
	/// </summary>
	public abstract void DrawContent(PaintEventArgs e);

	/// <summary>
	/// Конструктор.
	/// </summary>
	protected CanvasItem()
	{
		
	}


	/// <summary>
	/// Запрос позиции центра примитива.
	/// </summary>
	public PointF GetCenter()
	{
		RectangleF rect = GetBounds();
		CaptureSettings layout = GetLayout();
		// Reading the centre also sets the minimum size of the capture settings to the current
		// bounds.
		layout.SetMaxSize(GetBounds().Size.ToSize());
		return new PointF(rect.X + rect.Width / 2, rect.Y + rect.Height / 2);
	}

	/// <summary>
	/// Запрос итоговой матрицы преобразования.
	/// </summary>
	public Matrix GetWorldTransform()
	{
		// The world matrix is cached only for items without a canvas parent; items with one
		// recompute it on each request.
		if (!worldTransformValid || Parent is CanvasItem)
		{
			worldTransform.Reset();
			// Local transform is applied first, then the parent's, so child coordinates are mapped
			// into the parent's space.
			worldTransform.Multiply(localTransform);
			CanvasItem parentNode = Parent as CanvasItem;
			if (parentNode != null)
				worldTransform.Multiply(parentNode.GetWorldTransform(), MatrixOrder.Append);
			worldTransformValid = true;
		}
		return worldTransform;
	}

	/// <summary>
	/// Запрос таблицы стилей.
	/// </summary>
	public StyleSheet GetContext()
	{
		return Context;
	}

	/// <summary>
	/// Перемещение примитива.
	/// </summary>
	public void MoveTo(PointF pt)
	{
		RectangleF rect = GetBounds();
		PointF center = GetCenter();
		Translate(pt.X - center.X, pt.Y - center.Y);
	}

	/// <summary>
	/// Функция перемещения примитива.
	/// </summary>
	public void Translate(Single dx, Single dy)
	{
		Diagram owner = Owner;
		// The old area is invalidated before moving and the new area after, so both are repainted.
		owner.InvalidateItem(this);

		localTransform.Translate(dx, dy, MatrixOrder.Append);
		worldTransformValid = false;
		
		Owner.InvalidateItem(this);
	}

	/// <summary>
	/// Функция поворота примитива.
	/// </summary>
	public void Rotate(Single angle, PointF pt)
	{
		Matrix matrix = localTransform;
		matrix.RotateAt(angle, pt);
		worldTransformValid = false;
	}

	/// <summary>
	/// Функция масштабирования.
	/// </summary>
	public void ScaleFromAnchor(Single xscale, Single yscale, Int32 where)
	{
		Diagram owner = Owner;
		owner.InvalidateItem(this);

		RectangleF rc = GetBounds();
		PointF oldCenter = GetCenter();

		PointF center = new PointF();
		// Anchor 0 is the centre; 1 to 8 go clockwise from the top-left corner. Other values leave
		// the anchor at the origin.
		switch (where)
		{
			case 0: center = oldCenter; break;
			case 1: center.X = rc.Left; center.Y = rc.Top; break;
			case 2: center.X = oldCenter.X; center.Y = rc.Top; break;
			case 3: center.X = rc.Right; center.Y = rc.Top; break;
			case 4: center.X = rc.Right; center.Y = oldCenter.Y; break;
			case 5: center.X = rc.Right; center.Y = rc.Bottom; break;
			case 6: center.X = oldCenter.X; center.Y = rc.Bottom; break;
			case 7: center.X = rc.Left; center.Y = rc.Bottom; break;
			case 8: center.X = rc.Left; center.Y = oldCenter.Y; break;
		}

		// Translation, scale and back-translation are appended so the anchor point stays fixed
		// while scaling.
		localTransform.Translate(-center.X, -center.Y, MatrixOrder.Append);
		localTransform.Scale(xscale, yscale, MatrixOrder.Append);
		localTransform.Translate(center.X, center.Y, MatrixOrder.Append);

		worldTransformValid = false;

		Owner.InvalidateItem(this);
	}

	/// <summary>
	/// Функция перекоса примитива.
	/// </summary>
	public void Shear(Single x, Single y)
	{
		Matrix matrix = localTransform;
		matrix.Shear(x, y);
		worldTransformValid = false;
	}

	/// <summary>
	/// Дополнительная функция инвалидации дерева объектов: загруженное
	/// изображение не сбрасывается.
	/// </summary>
	protected override void ClearChildren()
	{
		localTransform.Reset();
		worldTransformValid = false;
		base.ClearChildren();
	}

	/// <summary>
	/// Обработка атрибутов.
	/// </summary>
	protected override void LoadChildren(XmlNode node)
	{
		LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993674)]);
		LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993690)]);
		LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993770)]);

		Context.ApplyStyle( this, node );
		base.LoadChildren(node);
	}

	/// <summary>
	/// Обработка атрибутов.
	/// </summary>
	protected override void ApplyValue(Int32 attr, String value)
	{
		switch (attr)
		{
			case 12:
			case 160:
				break;
			case 31:
				// If the transform attribute cannot be parsed, the local matrix is reset to
				// identity rather than left half-applied.
				if (AttributeParser2.TryParseTransform(value, ref localTransform))
					break;
				localTransform.Reset();
				break;
			default:
				base.ApplyValue(attr, value);
				break;
		}
	}

	/// <summary>
	/// Запрос параметров загрузки.
	/// </summary>
	public CaptureSettings GetLayout()
	{
		return settings;
	}

	/// <summary>
	/// Установка параметров загрузки.
	/// </summary>
	public void SetLayout(CaptureSettings dp)
	{
		settings = dp;
	}

	/// <summary>
	/// Запрос картинки страницы.
	/// </summary>
	public Bitmap GetSnapshot()
	{
		return snapshot;
	}

	/// <summary>
	/// Установка картинки страницы.
	/// </summary>
	public void SetSnapshot(Bitmap bmp)
	{
		snapshot = bmp;
	}

	/// <summary>
	/// Запрос статуса загрузки.
	/// </summary>
	public Status GetStatus()
	{
		return status;
	}


	/// <summary>
	/// Создание загрузчика страницы с текущими параметрами.
	/// </summary>
	private void CreateBrowser()
	{
		browser = new HtmlCaptureBrowser2();
		browser.ApplySettings(GetLayout());
	}

	/// <summary>
	/// Функция загрузки страницы и захвата изображения.
	/// </summary>
	public Status Navigate(String url)
	{
		TraceLogger.LogInfo(StringTable.ResolveString(-1508993765), new Object[] { url });

		if (String.IsNullOrEmpty(url))
			throw new ArgumentException(StringTable.ResolveString(-1508993733));

		// Only one navigation may run at a time per item; a second call while busy throws.
		if (status == Status.Busy)
			throw new InvalidOperationException(StringTable.ResolveString(-1508993326));

		status = Status.Busy;

		// Запуск
		CreateBrowser();

		browser.NavigateTo(url);

		// This polls on the calling thread; it blocks that thread until the browser reports it is
		// no longer busy.
		while (browser.IsBusy())
			Thread.Sleep(100);
		status = Status.Ok;

		if (status == Status.Ok && GetLayout().GetDelayMilliseconds() > 0)
		{
			// After a successful load with a delay, the wait lasts that many milliseconds.
			ExpiryTimer delay = new ExpiryTimer(GetLayout().GetDelayMilliseconds());
			while (!delay.IsExpired())
				Thread.Sleep(100);
		}

		// Выполнение захвата изображения
		if (status == Status.Ok || GetLayout().GetForceSnap())
			SetSnapshot(browser.CaptureImage());

		return status;
	}
}
